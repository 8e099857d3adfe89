' Decides whether a docked device passes a bump check against one gas cylinder and records the
' result. Each cylinder has a string in dev.CylinderGasMap where character i being "1" marks
' sensor i-1 as exposed to that cylinder. FastBumpCheck compares current readings with the
' cylinder concentrations in datRow. Only when every marked sensor is already within its threshold
' does it run Bump and then clear that cylinder's map. Bump grades each marked sensor, stores the
' grade in device buffers and LastBump, and saves history and port data through logOleDB. With an
' empty map, Bump instead handles the pump and the remaining-air flag.
Option Strict Off
Option Explicit On

Imports DockingE2.General
Imports System.Data.OleDb
Imports DockingE2.BaseCommunication
Imports System.Threading


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Cylinder is for the Test, Cal, Bump, Flow, Purge
    ''' </summary>
    Private Function isApplicationCylinder(ByVal device As BaseDevice, ByVal CylinderNo As Integer, Optional ByRef solenoid As Integer = -1, Optional ByRef sol As String = "") As Integer
        ' Returns the index into cradle.Order of the first entry for CylinderNo that qualifies, or
        ' -1. An entry with a positive GASsolenoid qualifies unless its solenoidPtn character at
        ' that position is 0. An entry without a positive GASsolenoid qualifies only when sol is
        ' empty or equals its solenoidPtn. solenoid ends as the accepted entry's GASsolenoid, or
        ' -1 if the last matching entry was rejected. It keeps its incoming value when no entry
        ' has this cylinder number.
        Dim pointer As Integer = -1
        Dim cradle As SDMBASE = device.Cradle

        Dim i As Integer
        For i = 0 To cradle.OrderCnt - 1
            If cradle.Order(i).CylinderNo = CylinderNo Then
                solenoid = cradle.Order(i).GASsolenoid
                If solenoid > 0 Then
                    ' Example: GASsolenoid 3 with solenoidPtn "110" rejects the entry because the
                    ' third character is 0, and the search goes on to later entries. A Nothing
                    ' pattern never rejects.
                    If (cradle.Order(i).solenoidPtn Is Nothing = False) AndAlso (Mid(cradle.Order(i).solenoidPtn, solenoid, 1) = 0) Then
                        solenoid = -1
                        pointer = -1
                    Else
                        pointer = i
                        Exit For
                    End If
                Else
                    ' With sol empty, any entry for the cylinder is accepted here.
                    If sol <> "" AndAlso cradle.Order(i).solenoidPtn <> sol Then
                        solenoid = -1
                        pointer = -1
                    Else
                        pointer = i
                        Exit For
                    End If
                End If
            End If
        Next i
        Return pointer
    End Function

    ''' <summary>
    ''' Do fast bump check
    ''' </summary>
    Private Sub FastBumpCheck(ByVal dev As BaseDevice, ByVal cylinderCnt As Int16, ByVal datRow As DataRow, ByVal logOleDB As OleDbCon, ByVal calDatePc As DateTime, ByVal testDate As DateTime, ByVal timeoutDTAir As Date,
                              ByRef doneBump As Boolean, ByRef remain As Boolean)
        ' cylinderCnt is 1-based, so index cylinderCnt - 1 selects this cylinder's map strings.
        ' The remaining parameters pass unchanged to Bump.
        Dim strErrMsg As String
        Dim intRet As Integer
        Dim i As Integer
        Dim cradle As SDMBASE
        Dim Threshold As Single
        Dim gasTag As String
        Dim gasConc As Single
        Dim beforeConc As Single
        Dim marginConc As Single

        Try
            ' CylinderGasMapOrg starts as zeros of the same length as the map. It collects a "1"
            ' for each sensor already within its margin, and is compared with the map afterwards
            ' to see whether every marked sensor passed.
            dev.CylinderGasMapOrg(cylinderCnt - 1) = "".PadLeft(Len(dev.CylinderGasMap(cylinderCnt - 1)), "0"c)
            cradle = dev.Cradle

            '/* 空気導入開始 */
            intRet = dev.NowDensityValueRead
            ' A non-zero return means the density read failed. dev.err is set before raising so
            ' that the catch recognises vbObjectError + 513 and leaves DeviceNotResponding in
            ' place instead of -9.
            If intRet <> 0 Then
                strErrMsg = g_ClsAppMessage.GetMessage("Message061")
                WriteLogList(General.AppMessage.EnumMessageType.ERR, strErrMsg)
                dev.err = BaseDevice.Errors.DeviceNotResponding
                Err.Raise(vbObjectError + 513, , strErrMsg)
            End If

            For i = 1 To dev.SensorCmdCount
                If Mid(dev.CylinderGasMap(cylinderCnt - 1), i, 1) = "1" Then
                    gasTag = Trim(dev.Name.Read.Data(i - 1))
                    ' datRow is read by sensor name for the cylinder concentration, and by name
                    ' plus "_Threshold" for the allowed deviation in percent.
                    gasConc = datRow(gasTag)
                    beforeConc = dev.NowDensityValue.Read.SensorValue(i - 1)
                    Threshold = datRow(gasTag & "_Threshold")
                    ' A raw reading of 56797 is skipped, which leaves that sensor's position at 0
                    ' in the Org string, so the cylinder cannot pass the fast check.
                    If beforeConc <> 56797 Then
                        ' The raw value is divided by the cradle's range factor for this sensor,
                        ' unit and concentration. It is then truncated to the sensor's decimal
                        ' point and formatted to its digit count, so it is compared on the same
                        ' scale as gasConc.
                        beforeConc = dev.NowDensityValue.Read.SensorValue(i - 1) / _
                        cradle.getRangeFc(dev.Name.Read.Data(i - 1), _
                        g_ClsOther.CodeUnitStr(dev.Unit.Read.Data(i - 1)), datRow(gasTag), _
                        dev.Cradle.Model)
                        beforeConc = g_ClsOther.TrancatePoint(beforeConc, dev.Point.Read.Point(i - 1))
                        beforeConc = g_ClsOther.DigitToFormat(beforeConc, dev.Digit.Read.Data(i - 1), False)
                        ' Example: gasConc 50 with Threshold 10 gives a margin of 5, so a reading
                        ' of 46 passes and 44 fails. For ToxicGas_Short sensors the margin comes
                        ' from 20.9 minus the concentration: gasConc 18 with Threshold 10 gives
                        ' 0.29.
                        If dev.SensorType.Read.Type(i - 1) <> SensorType.ToxicGas_Short Then
                            marginConc = gasConc * (Threshold / 100)
                        Else
                            marginConc = (20.9 - gasConc) * (Threshold / 100)
                        End If

                        If Math.Abs(gasConc - beforeConc) <= marginConc Then
                            Mid(dev.CylinderGasMapOrg(cylinderCnt - 1), i, 1) = Mid(dev.CylinderGasMap(cylinderCnt - 1), i, 1)
                        End If
                    End If
                End If
            Next i
            ' Equal strings mean every marked sensor is within margin. Bump grades and records
            ' them, then the valve control is written 0. Bump handles its own ordinary exceptions,
            ' so this write still runs after a failed Bump. The map is then copied into Org and
            ' zeroed, so later calls find no gas left on this cylinder. Otherwise Org is cleared
            ' and the map is kept.
            If dev.CylinderGasMapOrg(cylinderCnt - 1) = dev.CylinderGasMap(cylinderCnt - 1) Then
                Bump(dev, cylinderCnt, datRow, logOleDB, calDatePc, testDate, timeoutDTAir, doneBump, remain)

                intRet = dev.Cradle.ElectromagneticValveControlWrite(0)
                If intRet <> 0 Then
                    strErrMsg = g_ClsAppMessage.GetMessage("Message061")
                    WriteLogList(General.AppMessage.EnumMessageType.ERR, strErrMsg)
                    dev.err = BaseDevice.Errors.DeviceNotResponding
                    Err.Raise(vbObjectError + 513, , strErrMsg)
                End If

                dev.CylinderGasMapOrg(cylinderCnt - 1) = dev.CylinderGasMap(cylinderCnt - 1)
                dev.CylinderGasMap(cylinderCnt - 1) = "".PadLeft(Len(dev.CylinderGasMap(cylinderCnt - 1)), "0"c)
            Else
                dev.CylinderGasMapOrg(cylinderCnt - 1) = "".PadLeft(Len(dev.CylinderGasMap(cylinderCnt - 1)), "0"c)
            End If

        Catch exThred As ThreadAbortException
            '/* Bump待機中にストップボタンがクリック場合の例外なのでステータスを変更しない */
        Catch ex As Exception
            '/* ログを出力する */
            If Err.Number <> vbObjectError + 513 Then
                ' Only errors not raised above reach here, so device communication failures keep
                ' their own status.
                g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                dev.err = -9
                dev.ErrDescription = "FastBumpCheck() " & ex.Message
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Used for Normal Bump
    ''' </summary>
    Public Sub Bump(ByVal dev As BaseDevice, ByVal cylinderCnt As Int16, ByVal datRow As DataRow, ByVal logOleDB As OleDbCon, ByVal calDatePc As DateTime, ByVal testDate As DateTime, ByVal timeoutDTAir As Date,
                    ByRef doneBump As Boolean, ByRef remain As Boolean)
        '-------------------------------------
        'Bump Result
        '   0:Do nothing
        '   1:Fail
        '   2:Pass
        '-------------------------------------
        Dim calDateTime As DateTime                     'CalibrationDate
        ' Works only while dev.Status is Bump and dev.err is 0. If this cylinder's map has any
        ' "1", every marked sensor is graded. If it has none, only the pump shutdown is handled
        ' once timeoutDTAir is reached. doneBump is set True only after a complete grading pass.
        ' remain is written only in the no-gas branch, and only while the pump reads 1.
        Dim strErrMsg As String
        Dim intRet As Integer
        Dim i As Integer
        Dim intResult As Integer
        Dim doBump() As Boolean
        Dim calGas() As Single
        Dim Model As String
        Dim Threshold As Single
        Dim gasTag As String
        Dim gasConc As Single
        Dim beforeConc As Single
        Dim marginConc As Single, marginConc2 As Single
        Dim cradle As SDMBASE
        Dim strSQL As String
        Dim rdr As OleDbDataReader

        Try
            ' IsFail is reset on each call but BumpIsFail is not. A failure recorded earlier
            ' therefore stops later passes from setting LastStatus to BumpSuccess.
            dev.IsFail = False
            cradle = dev.Cradle

            If ((dev.Status = BaseDevice.EnumStatus.Bump) AndAlso _
       (InStr(dev.CylinderGasMap(cylinderCnt - 1), "1") <> 0)) And (dev.err = 0) Then
                ' One slot per sensor; unmarked sensors get -1 and False.
                ReDim calGas(dev.SensorCmdCount - 1)
                ReDim doBump(dev.SensorCmdCount - 1)

                '/* ボンベ上のセンサーを特定し、ボンベ濃度を取り出す */
                For i = 1 To dev.SensorCmdCount                               '13固定はどうか->センサー数に変更(20120702)
                    If Mid(dev.CylinderGasMap(cylinderCnt - 1), i, 1) = "1" Then
                        gasTag = Trim(dev.Name.Read.Data(i - 1))
                        calGas(i - 1) = datRow(gasTag)
                        calGas(i - 1) = g_ClsOther.DigitToFormat(calGas(i - 1), dev.Digit.Read.Data(i - 1), False)
                        doBump(i - 1) = True
                    Else
                        calGas(i - 1) = -1
                        doBump(i - 1) = False
                    End If
                Next i

                '/* Bump開始をログに出力する */
                strErrMsg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message067"), Trim(dev.SerialNo), "", "")
                WriteLogList(General.AppMessage.EnumMessageType.ERR, strErrMsg)

                intRet = dev.NowDensityValueRead
                If intRet <> 0 Then
                    strErrMsg = g_ClsAppMessage.GetMessage("Message061")
                    WriteLogList(General.AppMessage.EnumMessageType.ERR, strErrMsg)
                    dev.err = BaseDevice.Errors.DeviceNotResponding
                    Err.Raise(vbObjectError + 513, , strErrMsg)
                End If

                ' Header and history buffers are prepared before the loop fills per-sensor bump
                ' entries through setBumpBuffer. The history buffer takes the first stored bump
                ' execution date.
                dev.setHeaderBuffer()
                dev.setHistBuffer(dev.BumpResult.Read.execDate(0))
                dev.Did = True
                For i = 1 To dev.SensorCmdCount
                    If Mid(dev.CylinderGasMap(cylinderCnt - 1), i, 1) = "1" Then
                        gasTag = Trim(dev.Name.Read.Data(i - 1))
                        gasConc = datRow(gasTag)

                        beforeConc = dev.NowDensityValue.Read.SensorValue(i - 1)
                        ' A raw reading of 56797 fails the sensor at once. No bump buffer entry
                        ' and no LastBump update are made for it, because those steps sit in the
                        ' Else branch.
                        If beforeConc = 56797 Then
                            intResult = 1
                            dev.BumpIsFail = True
                            dev.IsFail = True
                            dev.LastStatus = BaseDevice.EnumStatus.BumpFail
                        Else
                            ' Both branches convert and grade the reading the same way. With the
                            ' FastBump setting on, the pump is also switched on.
                            If g_Setting.FastBump = True Then
                                beforeConc = dev.NowDensityValue.Read.SensorValue(i - 1) / _
                                cradle.getRangeFc(dev.Name.Read.Data(i - 1), _
                                g_ClsOther.CodeUnitStr(dev.Unit.Read.Data(i - 1)), datRow(gasTag), _
                                dev.Cradle.Model)
                                beforeConc = g_ClsOther.TrancatePoint(beforeConc, dev.Point.Read.Point(i - 1))
                                beforeConc = g_ClsOther.DigitToFormat(beforeConc, dev.Digit.Read.Data(i - 1), False)
                                Threshold = datRow(gasTag & "_Threshold")
                                If dev.SensorType.Read.Type(i - 1) <> SensorType.ToxicGas_Short Then
                                    marginConc = gasConc * (Threshold / 100)
                                    marginConc2 = gasConc * (Threshold / 100)
                                    If Math.Abs(gasConc - beforeConc) <= marginConc Then
                                        intResult = 2
                                        ' The first failing sensor sets BumpIsFail, so LastStatus
                                        ' ends as BumpFail whenever any sensor failed, whatever
                                        ' the order of passes and fails.
                                        If dev.BumpIsFail = False Then
                                            dev.LastStatus = BaseDevice.EnumStatus.BumpSuccess
                                        End If
                                    Else
                                        intResult = 1
                                        dev.BumpIsFail = True
                                        dev.IsFail = True
                                        dev.LastStatus = BaseDevice.EnumStatus.BumpFail
                                    End If
                                Else
                                    marginConc = (20.9 - gasConc) * (Threshold / 100)
                                    marginConc2 = 20.9 - ((20.9 - gasConc) * (Threshold / 100))
                                    If Math.Abs(gasConc - beforeConc) <= marginConc Then
                                        intResult = 2
                                        If dev.BumpIsFail = False Then
                                            dev.LastStatus = BaseDevice.EnumStatus.BumpSuccess
                                        End If
                                    Else
                                        intResult = 1
                                        dev.BumpIsFail = True
                                        dev.IsFail = True
                                        dev.LastStatus = BaseDevice.EnumStatus.BumpFail
                                    End If
                                End If

                                ' A reading of 0 leads to a write of 1. The no-gas branch later
                                ' reverses this with a write of 0 once timeoutDTAir has passed.
                                If dev.BalvePomp.Read = 0 Then
                                    intRet = dev.BalvePompWrite(1)
                                    If intRet <> 0 Then
                                        strErrMsg = g_ClsAppMessage.GetMessage("Message061")
                                        WriteLogList(General.AppMessage.EnumMessageType.ERR, strErrMsg)
                                        dev.err = BaseDevice.Errors.DeviceNotResponding
                                        Err.Raise(vbObjectError + 513, , strErrMsg)
                                    End If
                                End If
                            Else
                                beforeConc = dev.NowDensityValue.Read.SensorValue(i - 1) / _
                                cradle.getRangeFc(dev.Name.Read.Data(i - 1), _
                                g_ClsOther.CodeUnitStr(dev.Unit.Read.Data(i - 1)), datRow(gasTag), _
                                dev.Cradle.Model)
                                beforeConc = g_ClsOther.TrancatePoint(beforeConc, dev.Point.Read.Point(i - 1))
                                beforeConc = g_ClsOther.DigitToFormat(beforeConc, dev.Digit.Read.Data(i - 1), False)
                                Threshold = datRow(gasTag & "_Threshold")
                                If dev.SensorType.Read.Type(i - 1) <> SensorType.ToxicGas_Short Then
                                    marginConc = gasConc * (Threshold / 100)
                                Else
                                    marginConc = (20.9 - gasConc) * (Threshold / 100)
                                End If
                                If Math.Abs(gasConc - beforeConc) <= marginConc Then
                                    intResult = 2
                                    If dev.BumpIsFail = False Then
                                        dev.LastStatus = BaseDevice.EnumStatus.BumpSuccess
                                    End If
                                Else
                                    intResult = 1
                                    dev.BumpIsFail = True
                                    dev.IsFail = True
                                    dev.LastStatus = BaseDevice.EnumStatus.BumpFail
                                End If
                            End If

                            '/* ログに書き込む */
                            dev.setBumpBuffer(i - 1, beforeConc, gasConc, intResult)

                            '/* ロードした値をリフレッシュする */
                            If intResult = 2 Then
                                '/* キャリブレーション実施済みのデータ(Before, After, Bump, On/Off)をそのまま引き継ぐデータ */
                                dev.LastBump.Read.CalDate(i - 1) = calDatePc
                                ' On a pass, LastBump for this sensor takes the PC calibration
                                ' date, the converted reading and the cylinder concentration.
                                dev.LastBump.Read.Before(i - 1) = beforeConc
                                dev.LastBump.Read.After(i - 1) = gasConc
                            ElseIf intResult = 1 Then
                                ' On a fail, LastBump for this sensor is restored from this
                                ' device's PORT row. Columns are numbered by the 1-based sensor
                                ' index, e.g. BUMP_DATE3 for i = 3. DBNull becomes the initial
                                ' date or zero, and the reader is closed in Finally even if
                                ' reading throws.
                                strSQL = "SELECT "
                                strSQL &= "BUMP_DATE" & i & ","
                                strSQL &= "BUMP_RESULT" & i & ","
                                strSQL &= "BUMP_CONCENTRATION" & i
                                strSQL &= " FROM PORT"
                                strSQL &= "  WHERE ID = " & CStr(dev.ID)
                                rdr = logOleDB.SelectSql(strSQL)
                                Try
                                    rdr.Read()
                                    dev.LastBump.Read.CalDate(i - 1) = g_ClsStringHandler.DBNull2InitialDate(rdr.GetValue(0))
                                    dev.LastBump.Read.Before(i - 1) = g_ClsStringHandler.DBNull2Zero(rdr.GetValue(1))
                                    dev.LastBump.Read.After(i - 1) = g_ClsStringHandler.DBNull2Zero(rdr.GetValue(2))
                                Finally
                                    rdr.Close()
                                End Try
                            End If
                        End If
                    End If
                Next i

                'FastBumpの記録を残す
                Model = dev.Model
                ' Only GX-Force, Welretro and GW3 models record the fast bump; every other model
                ' records nothing. DirectCast throws if dev is not of that type, and the catch
                ' turns this into dev.err -9.
                Select Case Model
                    ' GX-6100, 9000Series and EAGLE3 are listed explicitly so they never reach the
                    ' is04 and isGW3 checks under Case Else.
                    Case "GX-6100"
                    Case "9000Series", _
                         "EAGLE3"
                    Case "GX-Force"
                        DirectCast(dev, GXForce).FastBumpRecord(calDateTime)
                    Case Else
                        If is04(Model) Then
                            DirectCast(dev, Welretro).FastBumpRecord(calDateTime)
                        ElseIf isGW3(Model) Then
                            DirectCast(dev, GW3).FastBumpRecord(calDateTime)
                        End If
                End Select

                ' History is inserted with the cradle serial number and calDatePc after all
                ' sensors are graded. For devices with the bump function, LastBumpRead then
                ' refreshes LastBump from the device before UpdatePortBump writes the port data.
                dev.InsertBumpHist(logOleDB, dev.Cradle.SerialNumber.Read, calDatePc)

                If UseBumpFunc(dev) Then

                    intRet = dev.LastBumpRead()
                    If intRet <> 0 Then
                        strErrMsg = g_ClsAppMessage.GetMessage("Message061")
                        WriteLogList(General.AppMessage.EnumMessageType.ERR, strErrMsg)
                        dev.err = BaseDevice.Errors.DeviceNotResponding
                        Err.Raise(vbObjectError + 513, , strErrMsg)
                    End If
                End If

                dev.UpdatePortBump(logOleDB)
                doneBump = True
            ElseIf ((dev.Status = BaseDevice.EnumStatus.Bump) AndAlso (InStr(dev.CylinderGasMap(cylinderCnt - 1), "1") = 0)) And (dev.err = 0) Then
                ' Before timeoutDTAir, remain is set True. At or after it, the pump is written 0
                ' and remain comes from RemainAirRefresh for this cylinder. If the pump reads 0,
                ' remain keeps its incoming value.
                If dev.BalvePomp.Read = 1 Then
                    If Now >= timeoutDTAir Then
                        intRet = dev.BalvePompWrite(0)
                        If intRet <> 0 Then
                            strErrMsg = g_ClsAppMessage.GetMessage("Message061")
                            WriteLogList(General.AppMessage.EnumMessageType.ERR, strErrMsg)
                            dev.err = BaseDevice.Errors.DeviceNotResponding
                            Err.Raise(vbObjectError + 513, , strErrMsg)
                        End If
                        remain = RemainAirRefresh(cylinderCnt, EnumStatus.BUMP)
                    Else
                        remain = True
                    End If
                End If
            End If
        Catch exThred As ThreadAbortException
            '/* Bump待機中にストップボタンがクリック場合の例外なのでステータスを変更しない */
        Catch ex As Exception
            ' Errors raised as vbObjectError + 513 keep the DeviceNotResponding status already
            ' set. Any other exception is logged and becomes error -9, with the method name in
            ' ErrDescription.
            If Err.Number <> vbObjectError + 513 Then
                '/* ログを出力する */
                g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                dev.err = -9
                dev.ErrDescription = "6973:ExecuteBump() " & ex.Message
            End If
        End Try
    End Sub

End Class
