' Runs one bump test over every cradle whose device is waiting for a bump. It marks those devices,
' flushes air, then walks the solenoid/gas table one cylinder at a time: it opens valves, watches
' flow, and calls Bump for each device whose gas map has a 1 for that cylinder. When
' forceCalibration is set, devices that fail a cylinder are calibrated with doCal and then
' returned to Bump. All steps share the per-device state (Status, err, CylinderGasMap,
' CylinderGasMapOrg) and the connection Dbm, and setProcErrorLog records progress after each
' phase. Error histories are written from a fresh connection in the Finally block, after which
' BumpResult and ShowResult report the outcome.
Option Strict Off
Option Explicit On

Imports System.Threading
Imports DockingE2.General

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "バンプ・校正処理"

    '------------------------------------------------------------------
    'プロシージャ名 : ExecuteBump
    '機能           : バンプテストを実行する。
    '引数           : byval forceCalibration as Boolean　校正を実行するかどうか
    '                 ByVal isAuto              As Boolean
    '                 ByRef calDatePc           As Date 校正開始時刻
    '返り値         : 0  ：正常終了
    '               : 0以外：異常終了
    '------------------------------------------------------------------
    Private Function ExecuteBump( _
     ByVal forceCalibration As Boolean, _
     ByVal isAuto As Boolean, _
     ByRef calDatePc As Date) As Integer

        ' Holds the last setProcErrorLog result of the current cylinder's measurement window; it
        ' is tested only after that cylinder has finished.
        Dim procResult As Integer
        Dim c As BaseDevice
        Dim sTmp As String
        Dim results As Integer

        ' The start time goes to the ByRef calDatePc before any other step, so the caller gets it
        ' even on the early return when no device is waiting. sCalDate is moved again to the end
        ' of each measurement window further down.
        Dim sCalDate As Date = Now()
        calDatePc = sCalDate
        ' Set once any device is switched from bump to calibration. It later makes the closing
        ' loop pause each device's status sending around the valve close, and it adds
        ' ShowResult(1) at the end.
        Dim autoEndCalcCalflg As Boolean = False
        ' Passed ByRef to Bump and FastBumpCheck and then to BumpResult. The outer abort handler
        ' shows results only when it is True.
        Dim bFail As Boolean = False
        ' Becomes True after a calibration pass completes for any device. The closing AirCal then
        ' uses the purge-calibration time instead of the air time.
        Dim fAutoRefresh As Boolean = False
        'タイミングボードフラグ
        Dim TBerr As Boolean = False
        Dim catOff As Boolean = False
        Dim airWaitCnt As Integer = 0
        ' Opened just before the air flush and shared by AirCal, Bump, doCal and setProcErrorLog.
        ' The Finally block disconnects it and opens a separate connection for the history writes.
        Dim Dbm As General.OleDbCon = Nothing

        'バンプ
        Dim tbump As Integer
        'カウンター
        Dim cnt As Integer

        'ハードストップがかかったかどうか
        Dim IsHardstop As Boolean = False
        Dim startCalibration As Boolean = False
        Dim ch As BaseCradle

        Dim tStation As Integer
        ' 1-based position of the current row in dtbSolenoidAndGas. cylinderCnt - 1 indexes
        ' CylinderGasMap for that row, and cylinderCnt - 2 indexes the row before it.
        Dim cylinderCnt As Short

        ' Catches failures from the preparation, from the history writes in the Finally block and
        ' from result reporting. Ordinary exceptions inside the main sequence are absorbed by the
        ' inner Try; only a thread abort passes through it to here.
        Try
            '各デバイスの前処理を行う
            For Each ch In g_Cradles
                c = ch.Device
                If Not c Is Nothing Then
                    '例外の場合の赤の点滅用に-1をセットする
                    c.intTmp2 = -1
                    ' err, Did and BumpToCal are cleared for every device present, whatever its
                    ' status, so values left from an earlier run do not carry into this one.
                    c.err = 0
                    c.Did = False
                    c.BumpToCal = False
                    ' Only devices in BumpStandby join this run. All others get IsSelected False,
                    ' which keeps them out of the history writes at the end.
                    If c.Status = BaseDevice.EnumStatus.BumpStandby Then

                        c.Status = BaseDevice.EnumStatus.Bump

                        'ポーリング間隔が長くなっているため待ちを入れないとシナリオ
                        'に反映されない事があります。
                        c.Cradle.EnablePolling = False
                        System.Threading.Thread.Sleep(500)

                        ' LastStatus starts as Bump. The calibration branch may later replace it
                        ' with CalibrationSuccess or CalibrationFail.
                        c.LastStatus = c.Status
                        c.AlarmCheckIsFail = False
                        c.BumpIsFail = False
                        c.CalibrationIsFail = False
                        c.intTmp2 = c.FlammablePattern.Data1
                        results = c.Cradle.CradleLEDWrite(BaseCradle.EnumLED.BLINK_ORANGE, BaseCradle.EnumLEDPosition.BUMP)
                        results = c.Cradle.CradleLEDWrite(BaseCradle.EnumLED.OFF, BaseCradle.EnumLEDPosition.CAL)
                        results = c.Cradle.CradleLEDWrite(BaseCradle.EnumLED.OFF, BaseCradle.EnumLEDPosition.ALARM)

                        ' IsSelected is what the Finally block uses to choose which devices get an
                        ' error history.
                        c.IsSelected = True
                        c.initSDMDataBump()
                        c.debugCommanIn("Bump Start")
                    Else
                        c.IsSelected = False
                    End If
                End If
            Next

            'バンプ主制御前にリストを表示する。
            RefreshDeviceListStatus()
            m_EnableAutoProcess = True

            'バンプを行うデバイスのシリアル番号を集める
            Dim mapNo As String = ""
            ' puncFlg is empty before the first serial and a comma afterwards, so three bump
            ' devices give "A,B,C" with no leading or trailing comma.
            Dim puncFlg As String = ""
            For Each ch In g_Cradles
                c = ch.Device
                If Not c Is Nothing Then
                    If c.Status = BaseDevice.EnumStatus.Bump Then
                        mapNo = mapNo & puncFlg & c.SerialNo
                        puncFlg = ","
                    End If
                End If
            Next

            ' mapNo is only tested for emptiness. When no device reached Bump, the function
            ' returns 0 at once, before any database connection, valve write or result reporting.
            If mapNo = "" Then
                ExecuteBump = 0
                GoTo INT_EXIT
            End If

            'バンプ開始
            sTmp = g_ClsAppMessage.GetMessage("Message065")
            WriteLogList(1, sTmp)

            Dim drDef As DataRow = Nothing

            RefreshDeviceListStatus()

            ' The four valve times read from the settings are handed to setAirOpenTime.
            ' solenoidOpenTimeAirCalibration is also the time given to AirCal and the offset for
            ' strBefore, the moment after which idle valves may close.
            Dim solenoidOpenTimeAirCalibration As Integer = g_Setting.ValveOpenTimeAirBumpTest
            Dim solenoidOpenTimePurgeBump As Integer = g_Setting.ValveOpenTimeAirCalibration
            Dim spvOpenTimeAirCalibration As Integer = g_Setting.ValveOpenTimePurgeBumpTest
            Dim spvOpenTimePurgeCalibration As Integer = g_Setting.ValveOpenTimePurgeCalibration

            setAirOpenTime(solenoidOpenTimeAirCalibration, solenoidOpenTimePurgeBump, spvOpenTimeAirCalibration, spvOpenTimePurgeCalibration)

            Dim sol As Integer = 0

            Try
                ' The connection is opened inside the inner Try, so the Finally of that Try
                ' disconnects it on every path.
                Dbm = New OleDbCon(g_Setting.DataLocation, "<DB_PASSWORD>", 1000, 10)

                'Air校正

                For Each ch In g_Cradles
                    c = ch.Device
                    If Not c Is Nothing Then
                        If c.Status = BaseDevice.EnumStatus.Bump Then
                            'Acceptance用判断取得
                            c.GasCombination.keep.Sensor(0) = c.GasCombination.Read.Sensor(0)
                            ' Unless g_SHisDryGasZero is 1, the pump/valve of each bump device is
                            ' opened before the first AirCal. A write failure marks the device
                            ' DeviceNotResponding but does not stop the loop or the run.
                            If Not g_SHisDryGasZero = 1 Then
                                'D.R.Y Gas校正無の場合、バルブを開ける
                                results = c.BalvePompWrite(1)
                                If results <> 0 Then
                                    sTmp = g_ClsAppMessage.GetMessage("Message061")
                                    WriteLogList(1, sTmp)
                                    c.err = BaseDevice.Errors.DeviceNotResponding
                                End If
                            End If
                        End If
                    End If

                Next

                '===============================================================================
                '--AirCal(0, tAirOpen, g_SHisDryGasZero) --
                ' g_SHisDryGasZero = 1　　　＊PurgeとAir両方が流れる校正
                ' g_SHisDryGasZero = 0　　　＊PurgeとAir両方が流れない校正
                ' g_SHisDryGasZero = -1　　　＊PurgeとCalGas234...は流れるがAirは流れない校正
                '================================================================================
                results = AirCal(0, solenoidOpenTimeAirCalibration, g_SHisDryGasZero, calDatePc, Dbm)
                If results <> 0 Then
                    '異常があった場合の処理
                End If
                ' setProcErrorLog takes a phase number: 0 here, cylinderCnt during the cylinders,
                ' and Rows.Count + 1 at the end. A nonzero return raises the application error
                ' code, which sends control to the inner Catch and ends the cylinder sequence.
                results = setProcErrorLog(sCalDate, BaseDevice.EnumStatus.Bump, Dbm, calDatePc, 0, BaseDevice.EnumStatus.Standby)
                If results <> 0 Then
                    ' vbObjectError + 513 marks an error that has already been logged. Every catch
                    ' block compares Err.Number with it, so err and ErrDescription set before the
                    ' raise are not replaced with -9.
                    Err.Raise(vbObjectError + 513)
                End If

                'バンプ前にバルブを閉じる
                For Each ch In g_Cradles
                    c = ch.Device
                    If Not c Is Nothing Then
                        ' Devices whose first cylinder uses no gas have their valve closed again
                        ' after the air flush. Devices that use gas keep the valve open, so the
                        ' first gas reaches them without another open.
                        If c.Status = BaseDevice.EnumStatus.Bump AndAlso InStr(c.CylinderGasMap(0), "1") = 0 Then
                            results = c.BalvePompWrite(0)
                            If results <> 0 Then
                                sTmp = g_ClsAppMessage.GetMessage("Message061")
                                WriteLogList(1, sTmp)
                                c.err = BaseDevice.Errors.DeviceNotResponding
                            End If
                        End If
                    End If
                Next
                results = setProcErrorLog(sCalDate, BaseDevice.EnumStatus.Bump, Dbm, calDatePc, 0, BaseDevice.EnumStatus.Standby)
                If results <> 0 Then
                    Err.Raise(vbObjectError + 513)
                End If


                ' Turns False only after a row with Application above 0 has been processed, so the
                ' transition block runs from the second bumped row onward. That block still reads
                ' the map entry of the row directly before, at cylinderCnt - 2.
                Dim isFirstCylinder As Boolean = True
                ' Three deadlines are set per cylinder: strBumpEnd closes the measurement window,
                ' strEnd is when FastBumpCheck may start, and strBefore is when valves of devices
                ' with no gas for this cylinder may close.
                Dim strBefore As Date
                Dim strBumpEnd As Date
                Dim strEnd As Date
                cylinderCnt = 1
                '全てのシリンダーについてループを行う
                Dim isExecuteBumpSol2 As Boolean = False
                Dim isExecuteBumpSol3 As Boolean = False
                Dim isExecuteBumpSol4 As Boolean = False

                ' Rows are processed in table order, one row per cylinder. Rows with Application 0
                ' are skipped but still advance cylinderCnt.
                For Each drDef In dtbSolenoidAndGas.Rows
                    ' Debug.Print output appears only in debug builds. SolenoidNo - 1 is the valve
                    ' index later written to the cradle.
                    Debug.Print("solenoid " & drDef!SolenoidNo - 1 & " cylinder(" & drDef!CylinderIdx & ")")
                    Debug.Print("Application" & drDef("Application"))
                    For colIdx As Integer = 0 To 5
                        Debug.Print(drDef(colIdx).ToString())
                    Next

                    'バンプ条件  0 : バンプを行わない
                    If drDef("Application") > 0 Then

                        If Not isFirstCylinder Then

                            tStation = 0
                            For Each ch In g_Cradles
                                c = ch.Device
                                If Not c Is Nothing Then
                                    ' Each device gets its own Try, so a failure marks only that
                                    ' device. A ThreadAbortException caught by the empty handler
                                    ' is raised again by the runtime at the end of that block and
                                    ' leaves the loop.
                                    Try
                                        c.booleanTmp2 = False

                                        ' The valve is opened only when the previous row had no
                                        ' gas and the current row has gas; InStr returns 0 when no
                                        ' "1" is present. Example: previous "00" and current "01"
                                        ' opens the valve; previous "01" writes nothing, since the
                                        ' valve stayed open.
                                        If c.Status = BaseDevice.EnumStatus.Bump AndAlso InStr(c.CylinderGasMap(cylinderCnt - 2), "1") <> 0 Then
                                            '前のシリンダーでガスが流れている
                                        Else
                                            If c.Status = BaseDevice.EnumStatus.Bump AndAlso InStr(c.CylinderGasMap(cylinderCnt - 1), "1") <> 0 Then
                                                results = c.BalvePompWrite(1)
                                                If results <> 0 Then
                                                    sTmp = g_ClsAppMessage.GetMessage("Message061")
                                                    WriteLogList(1, sTmp)
                                                    c.err = BaseDevice.Errors.DeviceNotResponding
                                                    ' The raise is caught just below for this device
                                                    ' only, so the other cradles continue. c.err keeps
                                                    ' DeviceNotResponding because of the Err.Number
                                                    ' test.
                                                    Err.Raise(vbObjectError + 513, , sTmp)
                                                End If
                                            End If
                                        End If
                                    Catch ex As ThreadAbortException
                                    Catch ex As System.Exception
                                        If Err.Number <> vbObjectError + 513 Then
                                            c.err = -9
                                            c.ErrDescription = "6715:ExecuteBump() " & ex.Message
                                        End If
                                    End Try
                                End If
                            Next

                            '異常終了を待つ
                            Do While tStation > 0
                                For Each ch In g_Cradles
                                    c = ch.Device
                                    If Not c Is Nothing Then
                                        Try
                                            System.Threading.Thread.Sleep(100)   'IOCモジュールの負荷分散を必要以上に行わないようにする。

                                        Catch t As ThreadAbortException
                                            tStation = tStation - 1
                                        Catch ex As Exception
                                            If Err.Number <> vbObjectError + 513 Then
                                                c.err = -9
                                                c.ErrDescription = "8311:ExecuteBump() " & ex.Message
                                            End If
                                            tStation = tStation - 1
                                        End Try
                                    End If
                                Next
                            Loop

                            ' When the next row uses solenoid 2 and dry-gas mode is not -1, an air
                            ' calibration in mode -1 runs first, and its progress is logged under
                            ' the current cylinderCnt.
                            If (Not (g_SHisDryGasZero = -1)) And (drDef("SolenoidNo") = 2) Then
                                results = AirCal(0, solenoidOpenTimeAirCalibration, -1, calDatePc, Dbm)
                                If results <> 0 Then
                                    '異常があった場合の処理
                                End If
                                results = setProcErrorLog(sCalDate, BaseDevice.EnumStatus.Bump, Dbm, calDatePc, cylinderCnt, BaseDevice.EnumStatus.Standby)
                                If results <> 0 Then
                                    Err.Raise(vbObjectError + 513)
                                End If
                            End If

                            For Each ch In g_Cradles
                                c = ch.Device
                                If Not c Is Nothing Then
                                    Try
                                        ' Devices that had gas in the previous row but none in
                                        ' this one get the electromagnetic valve set to index 0
                                        ' and solenoid 1's signal turned green. The empty catch
                                        ' lets the loop continue without changing c.err.
                                        If c.Status = BaseDevice.EnumStatus.Bump AndAlso InStr(c.CylinderGasMap(cylinderCnt - 2), "1") <> 0 Then
                                            'Solinoid Close
                                            If InStr(c.CylinderGasMap(cylinderCnt - 1), "1") = 0 Then
                                                results = c.Cradle.ElectromagneticValveControlWrite(0)
                                                If results <> 0 Then
                                                    sTmp = g_ClsAppMessage.GetMessage("Message061")
                                                    WriteLogList(1, sTmp)
                                                    'ここでは電磁弁中に Err を送らない
                                                    Err.Raise(vbObjectError + 513, , sTmp)
                                                End If
                                                'Solinoid 1 Green
                                                SolenoidSignal("sigSolenoid1", Signal.EnumSignal.GREEN)
                                            End If
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                            Next
                        End If

                        'サンプルバック
                        If g_InAutoProcess = False Then
                            ' ChangeGASPause runs unless CommonInlet at index SolenoidNo - 2 is
                            ' nonzero and equals CylinderIdx + 1. Example: SolenoidNo 3 and
                            ' CylinderIdx 1 give tbump 1 and cnt 2. With CommonInlet(1) = 2 there
                            ' is no pause; any other value calls ChangeGASPause.
                            tbump = drDef("SolenoidNo") - 2
                            cnt = drDef("CylinderIdx") + 1
                            If Not (g_Setting.CommonInlet(tbump) <> 0 AndAlso cnt = g_Setting.CommonInlet(tbump)) Then
                                ChangeGASPause(drDef, cylinderCnt, IsHardstop)
                                ' ChangeGASPause may set IsHardstop through its ByRef argument. In
                                ' that case StopThread is called, and IsHardstop later keeps the
                                ' inner handler from marking devices or purging air.
                                If IsHardstop = True Then
                                    StopThread()
                                End If
                            End If
                        End If

                        sol = drDef("SolenoidNo")

                        ' A positive BumpGasSuction in the row overrides the global bump time. For
                        ' example, 0 keeps ValveOpenTimeBumpTest and 45 gives 45 s. bumpTime sets
                        ' strBumpEnd and is also passed to doCal.
                        Dim bumpTime As Integer = g_Setting.ValveOpenTimeBumpTest
                        If drDef("BumpGasSuction") > 0 Then
                            bumpTime = drDef("BumpGasSuction")
                        End If
                        For Each ch In g_Cradles
                            c = ch.Device
                            If Not c Is Nothing Then
                                Try
                                    If c.Status = BaseDevice.EnumStatus.Bump Then

                                        ' The pump/valve is opened first, then the electromagnetic
                                        ' valve at index sol - 1, so SolenoidNo 3 writes 2.
                                        If InStr(c.CylinderGasMap(cylinderCnt - 1), "1") <> 0 Then

                                            results = c.BalvePompWrite(1)
                                            'バンプ・校正時は、BALVEの状態を確認しPOMPを発停する
                                            If results <> 0 Then
                                                sTmp = g_ClsAppMessage.GetMessage("Message061")
                                                WriteLogList(1, sTmp)
                                                c.err = BaseDevice.Errors.DeviceNotResponding
                                                Err.Raise(vbObjectError + 513, , sTmp)
                                            End If

                                            '設計仕様書Rev.A ３．９　バンプテスト手順(「全てのシリンダー」と記載)C29-040
                                            'Write the Electromagneti valve control By SolenoidNo
                                            Dim i As Integer = sol - 1
                                            results = c.Cradle.ElectromagneticValveControlWrite(i)
                                            If results <> 0 Then
                                                sTmp = g_ClsAppMessage.GetMessage("Message061")
                                                WriteLogList(1, sTmp)
                                                Err.Raise(vbObjectError + 513, , sTmp)
                                            Else
                                                ' TBerr records that at least one gas solenoid was
                                                ' switched. Both inner handlers run the purging
                                                ' AirCal only when it is True.
                                                TBerr = True
                                            End If

                                        End If

                                    End If
                                Catch ex As ThreadAbortException
                                Catch ex As System.Exception

                                    If Err.Number <> vbObjectError + 513 Then
                                        c.err = -9
                                        c.ErrDescription = "6778:ExecuteBump() " & ex.Message
                                    End If
                                End Try

                            End If
                        Next

                        RemainAirRefresh(cylinderCnt, EnumStatus.BUMP)

                        ' The signals of the other two gas solenoids are turned off before this
                        ' one turns green, and only solenoid 3 also stores the cylinder name as
                        ' LastGas. For any other sol, only the green signal below is set.
                        If sol = 2 Then
                            SolenoidSignal("sigSolenoid3", Signal.EnumSignal.OFF)
                            SolenoidSignal("sigSolenoid4", Signal.EnumSignal.OFF)
                        ElseIf sol = 3 Then
                            SolenoidSignal("sigSolenoid2", Signal.EnumSignal.OFF)
                            SolenoidSignal("sigSolenoid4", Signal.EnumSignal.OFF)

                            g_Setting.LastGas = CStr(drDef("CylinderName"))
                        ElseIf sol = 4 Then
                            SolenoidSignal("sigSolenoid2", Signal.EnumSignal.OFF)
                            SolenoidSignal("sigSolenoid3", Signal.EnumSignal.OFF)

                        End If

                        SolenoidSignal("sigSolenoid" & CStr(sol), Signal.EnumSignal.GREEN)

                        sTmp = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message084"), _
                            CStr(drDef("CylinderName")), "", "")
                        WriteLogList(1, sTmp)

                        'エラーカウントのRESET
                        For Each ch In g_Cradles
                            ' CradleErrorCount is reset on every cradle, so the flow-failure limit
                            ' counts from zero again for each cylinder.
                            ch.CradleErrorCount = 0
                            If Not ch.Device Is Nothing Then
                                Try
                                    If ch.Device.Status = BaseDevice.EnumStatus.Bump Then
                                        ' CylinderGasMapOrg for this cylinder is cleared to zeros
                                        ' of the same length; for example, a map of "0110" gives
                                        ' "0000". A 1 found in it after the measurement causes the
                                        ' working map to be restored from it.
                                        ch.Device.CylinderGasMapOrg(cylinderCnt - 1) = "".PadLeft(Len(ch.Device.CylinderGasMap(cylinderCnt - 1)), "0"c)
                                    End If
                                Catch ex As Exception
                                    Debug.Print(ex.Message)
                                End Try
                            End If
                        Next

                        '   end bump time 
                        strBumpEnd = DateAndTime.Now().AddSeconds(bumpTime)
                        ' Example: with bumpTime 60 and an air time of 30, the window ends 60 s
                        ' from now, FastBumpCheck may run after 10 s, and idle valves may close
                        ' after 30 s.
                        strEnd = DateAndTime.Now().AddSeconds(10)
                        strBefore = DateAndTime.Now().AddSeconds(solenoidOpenTimeAirCalibration)

                        ' The deadlines are taken before this wait, so the stabilising time counts
                        ' against the measurement window.
                        stabirizeWait(g_Setting.FlowCheckStartTime)

                        Dim blnFlow As Boolean = False
                        ' The loop ends when strBumpEnd passes or, earlier, when no device still
                        ' has gas for this cylinder with err 0.
                        Do While DateAndTime.Now < strBumpEnd
                            '２．３．５　ガス切替　ステップ２	バンプ測定
                            For Each ch In g_Cradles
                                c = ch.Device
                                If Not c Is Nothing Then
                                    Try
                                        Dim solNo As Integer = 0
                                        Dim solPtn As String = ""
                                        ' isApplicationCylinder filters the devices. A result of
                                        ' -1, or a solenoid other than sol - 1, skips the device
                                        ' by jumping to the label just before Next.
                                        If isApplicationCylinder(c, CInt(drDef("CylinderIdx") + 1), solNo, solPtn) = -1 Then
                                            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "CylinderIdx+1=" & drDef("CylinderIdx") + 1)
                                            GoTo CYLINDER_SKIP1
                                        End If
                                        If solNo <> sol - 1 Then
                                            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "skip (solenoid <> " & sol - 1 & ")")
                                            GoTo CYLINDER_SKIP1
                                        End If

                                        If c.Status = BaseDevice.EnumStatus.Bump AndAlso InStr(c.CylinderGasMap(cylinderCnt - 1), "1") <> 0 _
                                            And (c.err = 0) Then

                                            'ガス流し確認（流量があることを確認する）
                                            results = c.Cradle.FlowVolumeRead()
                                            If results <> 0 Then
                                                sTmp = g_ClsAppMessage.GetMessage("Message061")
                                                WriteLogList(1, sTmp)
                                                c.err = BaseDevice.Errors.DeviceNotResponding
                                                Err.Raise(vbObjectError + 513, , sTmp)
                                            End If

                                            ' Each failed FlowCheck adds one to CradleErrorCount,
                                            ' and a passing check does not reset it. With TimeOutB
                                            ' 3, the fourth failure closes the valve, logs
                                            ' Message050, sets err -4 and raises. Because err is
                                            ' no longer 0, the device drops out of the rest of the
                                            ' window.
                                            If FlowCheck(c) = False Then
                                                c.Cradle.CradleErrorCount += 1
                                                '流量検査が正常以外の場合（中止の条件）
                                                If c.Cradle.CradleErrorCount > g_Setting.TimeOutB Then
                                                    c.Cradle.CradleErrorCount = 0
                                                    c.Cradle.ElectromagneticValveControlWrite(0)
                                                    sTmp = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message050"), Trim(c.SerialNo), "", "")
                                                    WriteLogList(1, sTmp)
                                                    c.err = -4
                                                    Err.Raise(vbObjectError + 513, , sTmp)
                                                End If
                                            End If

                                            ' With FastBump on, FastBumpCheck runs on every pass
                                            ' once the 10 s mark is reached, with the same
                                            ' arguments that Bump receives later.
                                            If g_Setting.FastBump Then
                                                If DateAndTime.Now > strEnd Then
                                                    FastBumpCheck(c, cylinderCnt, drDef, Dbm, calDatePc, sCalDate, strBefore, bFail, blnFlow)
                                                End If
                                            End If

                                            ' Sets the polling rate: each measured device adds 800
                                            ' ms per pass, so three measured devices make a pass
                                            ' last about 2.4 s plus I/O time.
                                            System.Threading.Thread.Sleep(800)
                                        Else
                                            ' For devices with no gas in this cylinder, the
                                            ' pump/valve still open from before is closed once
                                            ' strBefore passes. RemainAirRefresh then sets
                                            ' blnFlow, which decides whether the valve wait after
                                            ' Bump must run. Before strBefore, blnFlow is simply
                                            ' set True.
                                            If c.Status = BaseDevice.EnumStatus.Bump AndAlso InStr(c.CylinderGasMap(cylinderCnt - 1), "1") = 0 And (c.err = 0) Then
                                                '２．３．５　ガス切替　ステップ７	Air              
                                                If InStr(c.CylinderGasMapOrg(cylinderCnt - 1), "1") = 0 Then
                                                    If c.BalvePomp.Read = 1 Then
                                                        If DateAndTime.Now >= strBefore Then

                                                            'ポンプが発停中ならバルブを止めるタイミングでポンプ停止
                                                            results = c.BalvePompWrite(0)
                                                            If results <> 0 Then
                                                                sTmp = g_ClsAppMessage.GetMessage("Message061")
                                                                WriteLogList(1, sTmp)
                                                                c.err = BaseDevice.Errors.DeviceNotResponding
                                                                Err.Raise(vbObjectError + 513, , sTmp)
                                                            End If

                                                            'Air Refresh
                                                            blnFlow = RemainAirRefresh(cylinderCnt, EnumStatus.BUMP)
                                                        Else
                                                            blnFlow = True
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If

                                    Catch ex As ThreadAbortException
                                    Catch ex As Exception
                                        If Err.Number <> vbObjectError + 513 Then
                                            c.err = -9
                                            c.ErrDescription = "6865:ExecuteBump() " & ex.Message
                                        End If

                                    End Try
                                End If
CYLINDER_SKIP1:
                            Next


                            ' Progress is logged after every pass; procResult keeps only the last
                            ' value.
                            procResult = setProcErrorLog(sCalDate, BaseDevice.EnumStatus.Bump, Dbm, calDatePc, cylinderCnt, BaseDevice.EnumStatus.Standby)

                            Dim sFinBump As Boolean = False
                            ' sFinBump becomes True as soon as one device still has gas for this
                            ' cylinder and err 0. If none does, the window ends early with "Fast
                            ' next".
                            For Each ch In g_Cradles
                                c = ch.Device
                                If Not c Is Nothing Then
                                    If c.Status = BaseDevice.EnumStatus.Bump AndAlso InStr(c.CylinderGasMap(cylinderCnt - 1), "1") <> 0 _
                                        And (c.err = 0) Then
                                        sFinBump = True
                                        Exit For
                                    End If
                                End If
                                System.Windows.Forms.Application.DoEvents()
                                System.Threading.Thread.Sleep(10)
                            Next
                            '２．３．５　ガス切替　ステップ９	ガス切替待ち
                            If Not sFinBump Then
                                WriteLogList(2, "Fast next")
                                Exit Do
                            End If

                        Loop

                        ' sCalDate moves to the end of the measurement window. It is passed to
                        ' Bump and used by the setProcErrorLog calls that follow.
                        sCalDate = Now()
                        Dim fBump As Boolean = False
                        '２．３．５　ガス切替　ステップ８	バンプ測定開始
                        For Each ch In g_Cradles
                            c = ch.Device
                            If Not c Is Nothing Then
                                Dim solNo As Integer = 0
                                Dim solPtn As String = ""
                                ' The same application and solenoid filter as in the measurement
                                ' loop, so Bump sees exactly the devices that were measured.
                                Select Case isApplicationCylinder(c, CInt(drDef("CylinderIdx") + 1), solNo, solPtn)
                                    Case -1
                                        g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "CylinderIdx+1=" & drDef("CylinderIdx") + 1)
                                        GoTo CYLINDER_SKIP2
                                End Select
                                If solNo <> sol - 1 Then
                                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "skip (solenoid <> " & sol - 1 & ")")
                                    GoTo CYLINDER_SKIP2
                                End If

                                If c.Status = BaseDevice.EnumStatus.Bump Then
                                    ' Bump runs once per device after the window closes, only for
                                    ' devices still in Bump with gas and err 0.
                                    If Not InStr(c.CylinderGasMap(cylinderCnt - 1), "1") = 0 And (c.err = 0) Then
                                        '２．３．５　ガス切替　ステップ１６	CDマップ確定・・・・Bump
                                        Bump(c, cylinderCnt, drDef, Dbm, calDatePc, sCalDate, strBefore, bFail, blnFlow)
                                    End If
                                    ' A 1 in CylinderGasMapOrg is copied back into CylinderGasMap
                                    ' for this cylinder, whether or not Bump ran for the device.
                                    If InStr(c.CylinderGasMapOrg(cylinderCnt - 1), "1") <> 0 Then
                                        '２．３．５　ガス切替　ステップ１７	Sampleback
                                        c.CylinderGasMap(cylinderCnt - 1) = c.CylinderGasMapOrg(cylinderCnt - 1)
                                    End If
                                End If
                            End If

                            System.Windows.Forms.Application.DoEvents()
                            System.Threading.Thread.Sleep(10)
CYLINDER_SKIP2:
                        Next

                        'バンプ失敗のデバイスを校正に回す
                        If forceCalibration Then
                            ' Devices marked IsFail after Bump are switched to Calibration with
                            ' BumpToCal set, so the calibration steps and the check below can find
                            ' them by that status.
                            For Each ch In g_Cradles
                                c = ch.Device
                                If Not c Is Nothing Then
                                    If c.Status = BaseDevice.EnumStatus.Bump AndAlso InStr(c.CylinderGasMap(cylinderCnt - 1), "1") <> 0 _
                                        And (c.err = 0) Then
                                        If c.IsFail Then
                                            c.BumpToCal = True
                                            c.Status = BaseDevice.EnumStatus.Calibration
                                            autoEndCalcCalflg = True
                                            fBump = True
                                        End If
                                    End If
                                End If
                            Next

                            If fBump Then
                                sTmp = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message084"), _
                                    CStr(drDef("CylinderName")), "", "")
                                WriteLogList(1, sTmp)
                                ' doCal receives bumpTime through CShort, which throws
                                ' OverflowException above 32767. blnFlow is cleared here, so the
                                ' valve wait loop is skipped after a calibration.
                                doCal(cylinderCnt, drDef, Dbm, CShort(bumpTime))
                                blnFlow = False
                                procResult = setProcErrorLog(calDatePc, BaseDevice.EnumStatus.Calibration, Dbm, calDatePc, cylinderCnt, BaseDevice.EnumStatus.Bump)
                                sTmp = g_ClsAppMessage.GetMessage("Message577")
                                WriteLogList(1, sTmp)
                                getCalResult(calDatePc, Dbm)

                                For Each ch In g_Cradles
                                    c = ch.Device
                                    If Not c Is Nothing Then
                                        If c.Status = BaseDevice.EnumStatus.Calibration AndAlso InStr(c.CylinderGasMap(cylinderCnt - 1), "1") <> 0 _
                                            And (c.err = 0) Then
                                            ' Success clears IsFail. Both outcomes set LastStatus
                                            ' and return the device to Bump, so the next cylinder
                                            ' treats it as a bump device again, and fAutoRefresh
                                            ' switches the closing air time.
                                            If c.CalibrationIsFail Then
                                                c.LastStatus = BaseDevice.EnumStatus.CalibrationFail
                                            Else
                                                c.LastStatus = BaseDevice.EnumStatus.CalibrationSuccess
                                                c.IsFail = False
                                            End If
                                            c.Status = BaseDevice.EnumStatus.Bump
                                            fAutoRefresh = True
                                        End If
                                    End If
                                Next
                            End If
                        End If

                        'Air Refreshが終わるまでバルブを止める
                        Do While blnFlow
                            ' Loops without sleeping until devices with no gas for this cylinder
                            ' have closed their valves after strBefore. It ends when no valve is
                            ' open or when RemainAirRefresh returns False.
                            Dim waitValve As Boolean = False
                            For Each ch In g_Cradles
                                c = ch.Device
                                If Not c Is Nothing Then
                                    Try
                                        If c.Status = BaseDevice.EnumStatus.Bump AndAlso InStr(c.CylinderGasMap(cylinderCnt - 1), "1") = 0 _
                                            And (c.err = 0) Then
                                            If c.BalvePomp.Read = 1 Then
                                                waitValve = True
                                                If DateAndTime.Now >= strBefore Then
                                                    results = c.BalvePompWrite(0)
                                                    If results <> 0 Then
                                                        sTmp = g_ClsAppMessage.GetMessage("Message061")
                                                        WriteLogList(1, sTmp)
                                                        c.err = BaseDevice.Errors.DeviceNotResponding
                                                        Err.Raise(vbObjectError + 513, , sTmp)
                                                    End If
                                                    blnFlow = RemainAirRefresh(cylinderCnt, EnumStatus.BUMP)
                                                    If Not blnFlow Then
                                                        Exit For
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                            Next
                            If Not waitValve Then
                                blnFlow = False
                            End If
                        Loop

                        isFirstCylinder = False
                        If procResult <> 0 Then
                            '異常があった場合の処理
                        End If
                    End If

                    If sol = 2 Then
                        isExecuteBumpSol2 = True
                    ElseIf sol = 3 Then
                        isExecuteBumpSol3 = True
                    ElseIf sol = 4 Then
                        isExecuteBumpSol4 = True
                    End If

                    ' Advances for every row, including skipped ones, so after the loop it equals
                    ' Rows.Count + 1. This is the same phase number the error paths pass to
                    ' setProcErrorLog; with three rows it ends at 4.
                    cylinderCnt += 1
                    Debug.Print("cylinderCnt " & cylinderCnt)
                Next

                'シート終了後のAir校正
                results = AirCal(2, _
                AirTime(fAutoRefresh, IIf(fAutoRefresh, spvOpenTimePurgeCalibration, spvOpenTimeAirCalibration), airWaitCnt), _
                -1, calDatePc, Dbm)
                ' The closing air calibration runs in mode -1, with a time from AirTime based on
                ' the purge-calibration value when any calibration ran. A failure raises into the
                ' inner handler, which closes the valves itself.
                If results <> 0 Then
                    Err.Raise(vbObjectError + 513)
                End If

                tStation = 0
                For Each ch In g_Cradles
                    c = ch.Device
                    If Not c Is Nothing Then
                        Try
                            c.booleanTmp2 = False
                            ' When a calibration ran, each device's status sending is paused
                            ' around the valve close. Both WaitSend flags are set, and the loop
                            ' waits in 1 s steps, leaving once either flag is cleared elsewhere or
                            ' the flash-memory read thread is not alive.
                            If autoEndCalcCalflg Then
                                c.debugCommanIn("停止依頼")
                                c.WaitSendControl = True
                                c.WaitSendStatus = True
                                Do While c.WaitSendControl And c.WaitSendStatus
                                    If Not (Not c.threadFlashMemoryPartRead Is Nothing AndAlso c.threadFlashMemoryPartRead.IsAlive) Then
                                        Exit Do
                                    End If
                                    System.Threading.Thread.Sleep(1000)
                                    System.Windows.Forms.Application.DoEvents()
                                Loop
                                c.debugCommanIn("依頼完了")
                            End If

                            ' Every device present has its pump/valve closed here, not only the
                            ' bump devices.
                            results = c.BalvePompWrite(0)
                            If results <> 0 Then
                                sTmp = g_ClsAppMessage.GetMessage("Message061")
                                WriteLogList(1, sTmp)
                                c.err = BaseDevice.Errors.DeviceNotResponding
                                Err.Raise(vbObjectError + 513, , sTmp)
                            End If

                            'Polling 再起動
                            If autoEndCalcCalflg Then
                                c.debugCommanIn("再開依頼")
                                c.WaitSendStatus = False
                                Do While Not c.threadFlashMemoryPartRead Is Nothing AndAlso c.threadFlashMemoryPartRead.IsAlive
                                    System.Threading.Thread.Sleep(1000)
                                    System.Windows.Forms.Application.DoEvents()
                                Loop
                            End If

                        Catch ex As ThreadAbortException

                        Catch ex As System.Exception
                            If Err.Number <> vbObjectError + 513 Then
                                c.err = -9
                                c.ErrDescription = "7033:ExecuteBump() " & ex.Message
                            End If
                        Finally
                            If catOff Then
                                CatOnOff(True, c, 1)
                                catOff = False
                            End If
                        End Try
                    End If
                Next

                '異常終了を待つ
                Do While tStation > 0
                    For Each ch In g_Cradles
                        c = ch.Device
                        If Not c Is Nothing Then
                            Try
                                System.Threading.Thread.Sleep(100)   'IOCモジュールの負荷分散を必要以上に行わないようにする。

                            Catch t As ThreadAbortException
                                tStation = tStation - 1
                            Catch ex As Exception
                                If Err.Number <> vbObjectError + 513 Then
                                    c.err = -9
                                    c.ErrDescription = "8889:ExecuteBump() " & ex.Message
                                End If
                                tStation = tStation - 1
                            End Try

                        End If
                    Next
                Loop


                ' Final progress entry, written with cylinderCnt equal to Rows.Count + 1.
                results = setProcErrorLog(sCalDate, BaseDevice.EnumStatus.Bump, Dbm, calDatePc, cylinderCnt, BaseDevice.EnumStatus.Standby)

            Catch ex As System.Threading.ThreadAbortException
                ' A thread abort during the sequence is handled here. The catch logs it, calls
                ' CommandEnable(-1), runs the purging AirCal if a gas solenoid was opened, and
                ' closes every pump/valve. The runtime raises the abort again when this block
                ' ends, so the Finally runs and then the outer abort handler.
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                sTmp = g_ClsAppMessage.GetMessage("Message093")
                WriteLogList(1, sTmp)
                CommandEnable(-1)

                If TBerr Then
                    'Air do
                    results = AirCal(2, _
                                         AirTime(fAutoRefresh, IIf(fAutoRefresh, spvOpenTimePurgeCalibration, spvOpenTimeAirCalibration), airWaitCnt), _
                                         -1, calDatePc, Dbm)
                End If

                tStation = 0
                For Each ch In g_Cradles
                    c = ch.Device
                    If Not c Is Nothing Then
                        c.booleanTmp2 = False
                        results = c.BalvePompWrite(0)
                        If catOff Then
                            CatOnOff(True, c, 1)
                            catOff = False
                        End If
                    End If
                Next
                Do While tStation > 0
                    For Each ch In g_Cradles
                        c = ch.Device
                        If Not c Is Nothing Then
                            Try
                                System.Threading.Thread.Sleep(100)   'IOCモジュールの負荷分散を必要以上に行わないようにする。
                            Catch t As ThreadAbortException
                                tStation = tStation - 1
                            Catch ex1 As Exception
                                If Err.Number <> vbObjectError + 513 Then
                                    c.err = -9
                                    c.ErrDescription = "8995:ExecuteBump() " & ex1.Message
                                End If
                                tStation = tStation - 1
                            End Try
                        End If
                    Next
                Loop


            Catch ex As System.Exception
                ' Any other exception ends the cylinder sequence here. Unless a hard stop was
                ' requested, Bump devices without an error are marked -9 and progress is logged as
                ' phase Rows.Count + 1. The stack trace is also written below in every case.
                If IsHardstop = False Then
                    If Err.Number <> vbObjectError + 513 Then
                        g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                    End If
                    For Each ch In g_Cradles
                        c = ch.Device
                        If Not c Is Nothing Then
                            If c.Status = BaseDevice.EnumStatus.Bump Then
                                If c.err = 0 Then
                                    c.err = -9
                                    c.ErrDescription = "8506:ExecuteBump()"
                                End If
                            End If
                        End If
                    Next

                    results = setProcErrorLog(sCalDate, BaseDevice.EnumStatus.Bump, Dbm, calDatePc, dtbSolenoidAndGas.Rows.Count + 1, BaseDevice.EnumStatus.Standby)
                End If

                'abnomal
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                sTmp = g_ClsAppMessage.GetMessage("Message093")
                WriteLogList(1, sTmp)
                CommandEnable(-1)

                ' After a hard stop, the purging air calibration is left out.
                If TBerr And (IsHardstop = False) Then
                    'Air do
                    results = AirCal(2, _
                                         AirTime(fAutoRefresh, IIf(fAutoRefresh, spvOpenTimePurgeCalibration, spvOpenTimeAirCalibration), airWaitCnt), _
                                         -1, calDatePc, Dbm)
                End If


                tStation = 0
                For Each ch In g_Cradles
                    c = ch.Device
                    If Not c Is Nothing Then
                        c.booleanTmp2 = False
                        ' Every pump/valve is closed. The exception is not rethrown, so after the
                        ' Finally the normal result reporting runs and the function returns 0.
                        results = c.BalvePompWrite(0)
                        If catOff Then
                            CatOnOff(True, c, 1)
                            catOff = False
                        End If
                    End If
                Next
                Do While tStation > 0
                    For Each ch In g_Cradles
                        c = ch.Device
                        If Not c Is Nothing Then
                            Try
                                System.Threading.Thread.Sleep(100)   'IOCモジュールの負荷分散を必要以上に行わないようにする。
                            Catch t As ThreadAbortException
                                tStation = tStation - 1
                            Catch ex1 As Exception
                                If Err.Number <> vbObjectError + 513 Then
                                    c.err = -9
                                    c.ErrDescription = "9125:ExecuteBump() " & ex1.Message
                                End If
                                tStation = tStation - 1
                            End Try
                        End If
                    Next
                Loop
            Finally
                ' The working connection is closed before a new one is opened for the history
                ' writes.
                If Not Dbm Is Nothing Then
                    Dbm.Disconnect()
                    Dbm = Nothing
                End If
                'エラーになったデバイスの履歴を登録する
                Dbm = New OleDbCon(g_Setting.DataLocation, "<DB_PASSWORD>", 1000, 10)
                ' The inner Finally disconnects the history connection even if a write throws;
                ' that exception then goes to the outer handler.
                Try
                For Each ch In g_Cradles
                    c = ch.Device
                    ' Only devices selected at the start, with err not 0, are recorded. BumpError
                    ' writes a bump history. CalibrationError reads temperature and humidity first
                    ' and writes a calibration history. Both are keyed by calDatePc.
                    If Not c Is Nothing AndAlso c.IsSelected Then

                        If c.Status = BaseDevice.EnumStatus.BumpError And Not c.err = 0 Then
                            c.MakeCalErrHeader(calDatePc)

                            c.InsertBumpHist(Dbm, c.Cradle.SerialNumber.Read, calDatePc)


                        ElseIf (c.Status = BaseDevice.EnumStatus.CalibrationError) And Not c.err = 0 Then
                            ch.TemperHumidRead()
                            c.MakeCalErrHeader(calDatePc)
                            c.InsertCalHist(Dbm, c.Cradle.SerialNumber.Read, calDatePc)
                        End If
                    End If
                Next
                Finally
                'データベースとの接続を解除
                If Not Dbm Is Nothing Then
                    Dbm.Disconnect()
                    Dbm = Nothing
                End If
                End Try
            End Try

            '結果の管理を行う
            BumpResult(forceCalibration, isAuto, calDatePc, bFail)
            ' ShowResult(0) always follows BumpResult; ShowResult(1) is added only when a device
            ' was switched to calibration.
            ShowResult(0)
            If autoEndCalcCalflg Then ShowResult(1)

            sTmp = g_ClsAppMessage.GetMessage("Message066")
            WriteLogList(1, sTmp)
        Catch ex As ThreadAbortException
            'Error
            sTmp = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message571"), _
                                                      g_ClsAppMessage.GetMessage("String064"), "", "")
            ' An abort outside the sequence still runs BumpResult, and shows results when bFail is
            ' set. The abort continues after this block, so no return value is produced.
            WriteLogList(1, sTmp)

            BumpResult(forceCalibration, isAuto, calDatePc, bFail)

            If bFail Then
                ShowResult(0)
                If fAutoRefresh Then ShowResult(1)
            End If
        Catch ex As System.Exception
            ' Any other exception outside the sequence is handled here. Bump devices without an
            ' error get -9, and only when that happened does a short-lived connection log phase
            ' Rows.Count + 1.
            If Err.Number <> vbObjectError + 513 Then
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                sTmp = g_ClsAppMessage.GetMessage("Message000")
                WriteLogList(1, sTmp)
            End If

            Dim ErrForced As Boolean = False

            For Each ch In g_Cradles
                c = ch.Device
                If Not c Is Nothing Then
                    If c.Status = BaseDevice.EnumStatus.Bump Then
                        If c.err = 0 Then
                            c.err = -9
                            c.ErrDescription = "7180:ExecuteBump() ?"
                            ErrForced = True
                        End If
                    End If
                End If
            Next

            If ErrForced Then
                Dbm = New OleDbCon(g_Setting.DataLocation, "<DB_PASSWORD>", 1000, 10)

                results = setProcErrorLog(sCalDate, BaseDevice.EnumStatus.Bump, Dbm, calDatePc, dtbSolenoidAndGas.Rows.Count + 1, BaseDevice.EnumStatus.Standby)

                Dbm.Disconnect()
                Dbm = Nothing
            End If

            ' For devices in BumpError with an error, auto runs check the calibration date, and
            ' the auto power-off time is set WaitingTimeForAutoPowerOff seconds ahead. Every
            ' device present then has err cleared and polling re-enabled after the preparation
            ' loop disabled it.
            For Each ch In g_Cradles
                c = ch.Device
                If Not c Is Nothing Then
                    If (c.Status = BaseDevice.EnumStatus.BumpError) And Not c.err = 0 Then
                        If isAuto Then
                            CheckCalibrationDate(c, isAuto)
                        End If
                        c.AutoPowerOffTime = DateAndTime.Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)
                    End If

                    c.err = 0
                    c.Cradle.EnablePolling = True
                End If

            Next
            ShowResult(0)
            sTmp = g_ClsAppMessage.GetMessage("Message091")
            WriteLogList(1, sTmp)

            If startCalibration Then
                StartCalibrationProcess()
            End If

            ' -1 comes only from this path. The early exit and every other completed path return
            ' 0.
            ExecuteBump = -1
            Exit Function
        End Try

' Reached both by the early exit and by normal completion, including after the inner handler has
' caught an exception.
INT_EXIT:

        '正常終了
        ExecuteBump = 0

    End Function

#End Region

End Class
