' Assigns gas solenoids for the cradles waiting for a calibration (type 0) or bump test (type 1),
' then builds the dtbSolenoidAndGas table that lists each cylinder with its gas readings and
' thresholds. setSolenoidAndGas merges the cylinders of all waiting cradles into one list and
' moves the common-inlet cylinders to the front. It then rewrites each waiting cradle's Order so
' that slot k matches list entry k, chooses a solenoid for every unassigned order, and builds the
' table from the aligned slots. The helpers below look up thresholds, free inlets and assigned
' solenoids. Option Strict Off allows the implicit conversions used throughout, such as comparing
' a Mid result with 0.
Option Strict Off
Option Explicit On

Imports DockingE2.Signal
Imports DockingE2.General
Imports JRO
Imports System.Runtime.InteropServices


Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

	Public Delegate Sub DelegateShort(ByVal s As Short)
	Public Delegate Sub DelegateNone()
	Public Delegate Sub DelegateStr(ByVal s As String)
	Public Delegate Sub DelegateStr2(ByVal s1 As String, ByVal s2 As String)
    Public Delegate Sub DelegateBoolean(ByVal b As Boolean)
    Public Delegate Function DelegateSolenoidSignal(ByVal Name As String, ByVal sig As EnumSignal) As EnumSignal

    ''' <summary>
    ''' CRADLE_E3 through E3_E reuse the values 12 to 17 of CRADLE_04 through Welretro_E, so the two
    ''' groups cannot be told apart by value, and converting one of these values to text may give
    ''' either name.
    ''' </summary>
    Private Enum EnumDeviceImage
		CRADLE_Force = 0
		CRADLE_ForceE = 1 '' 前はbmpでアサインされていたがSolenoidを光らせない場合、MGのStatusをこれにする。 aug . 27 2010
		Force_0 = 2
		Force_1 = 3
		Force_F = 4
		Force_E = 5
		CRADLE_GW3 = 6
		CRADLE_GW3E = 7 '' 前はbmpでアサインされていたがSolenoidを光らせない場合、GW3のStatusをこれにする。 aug . 27 2010
		GW3_0 = 8
		GW3_1 = 9
		GW3_F = 10
		GW3_E = 11
		CRADLE_04 = 12
		CRADLE_04E = 13
		Welretro_0 = 14
		Welretro_1 = 15
		Welretro_F = 16
		Welretro_E = 17

        CRADLE_E3 = 12
        CRADLE_E3E = 13
        E3_0 = 14
        E3_1 = 15
        E3_F = 16
        E3_E = 17

    End Enum



    'シリンダ工程にエアパージ工程がある場合、アサインされているクレードルについてすべてのシリンダを検索する。
    ''' <summary>
    ''' シリンダ工程からエアパージ工程がある場合、アサインされているクレードルについてすべてのシリンダを検索する。
    ''' </summary>
    ''' <note>
    ''' <para>修正履歴</para>
    ''' <para>2013/04/30 ガス取り合い対応</para>
    ''' </note>
    ''' <remarks></remarks>
    Friend Function setSolenoidAndGas(ByVal type As Integer) As Boolean
        ' cPrev and sPrev are parallel lists in which every entry is four characters, ",NNN" for
        ' the cylinder and ",PPP" for the pattern. A position found in cPrev therefore points to
        ' the matching entry in sPrev, as in ",003,007" paired with ",010,001".
        Dim cPrev As String = ""
        Dim cCur As String = ""
        Dim sPrev As String
        Dim sCur As String
        Dim dev As BaseDevice
        Dim i, j As Integer
        Dim k As Integer
        Dim bufAryStr As Array
        Dim bResult As Boolean
        Dim bufStr As Array
        Dim CurCylName As String
        Dim bufBase As SDMBASE
        Dim elm As Integer
        Dim elem As Integer
        Dim cradleNo As Integer
        Dim sol As Integer

        sCur = ""
        sPrev = ""
        bufBase = Nothing
        elm = 0

        Dim cradleIdx As Integer

        For cradleIdx = 0 To g_Cradles.Count - 1
            bufBase = g_Cradles(cradleIdx)
            dev = g_Cradles(cradleIdx).Device
            If dev IsNot Nothing Then
                ' Type 0 selects cradles in CalibrationStandby and type 1 selects those in
                ' BumpStandby, and the same test is repeated in every loop. Any other type selects
                ' no cradle, so cPrev stays empty and the function returns False.
                If (type = 0 And dev.Status = BaseDevice.EnumStatus.CalibrationStandby) Or _
                  (type = 1 And dev.Status = BaseDevice.EnumStatus.BumpStandby) Then
                    For i = 0 To bufBase.OrderCnt - 1
                        ' D3 keeps every token three digits wide, so a search for ",NNN" cannot
                        ' match part of another number, as long as cylinder numbers stay below
                        ' 1000.
                        cCur = bufBase.Order(i).CylinderNo.ToString("D3")
                        sCur = bufBase.Order(i).solenoidPtn
                        ' InStr returns 0 when the cylinder is not yet in the list, and the entry
                        ' is then added unconditionally.
                        elem = InStr(cPrev, ("," & cCur))
                        If elem = 0 Then
                            cPrev = cPrev & "," & cCur
                            sPrev = sPrev & "," & sCur
                            elm = elm + 1
                        Else
                            '既にシリンダ番号がある場合は電磁弁パターンが同一かどうかを確認するこのシリンダがほかのシリンダとCollisionしないように
                            Dim elmWork As Integer
                            Dim cPrevWork As String
                            Dim sPrevWork As String
                            Dim bAdd As Boolean
                            cPrevWork = cPrev
                            sPrevWork = sPrev
                            bAdd = True
                            ' Walks each occurrence of this cylinder and compares the pattern at
                            ' the same offset. Example: cPrev ",003,003", sPrev ",010,001", new
                            ' pattern "001". The first match has ",010", so both strings are cut
                            ' to ",003" and ",001", and the second match is equal, so nothing is
                            ' added.
                            Do
                                elmWork = InStr(cPrevWork, "," & cCur)
                                If elmWork = 0 Then
                                    Exit Do
                                End If
                                If Mid(sPrevWork, elmWork, 4) = "," & sCur Then '既に登録あり→追加対象外
                                    bAdd = False
                                    Exit Do
                                Else                                                '既に登録はあるが、このシリンダとは電磁弁が異なる。
                                    ' Both work strings are cut by the same amount past the
                                    ' matched token, so the next InStr finds the next occurrence
                                    ' and the offsets stay aligned.
                                    cPrevWork = Mid(cPrevWork, elmWork + 4)
                                    bAdd = True
                                    sPrevWork = Mid(sPrevWork, elmWork + 4)
                                    If cPrevWork = "" Then
                                        Exit Do
                                    End If
                                End If
                            Loop
                            ' A cylinder that is already listed, but with a different solenoid
                            ' pattern, gets its own entry.
                            If bAdd = True Then
                                cPrev = cPrev & "," & cCur
                                sPrev = sPrev & "," & sCur
                                elm = elm + 1
                            End If
                        End If
                    Next i
                End If
            End If
        Next cradleIdx

        Dim colon As Integer

        '共通インレットをシリンダ優先順位の高い順に追加する。追加先はリストの先頭。
        For elem = 2 To 0 Step -1
            cCur = g_Setting.CommonInlet(elem).ToString("D3")

            If cCur <> "000" Then
                '共通インレットが初期値でない場合、現在の使用対象シリンダリストにすでに含まれているかを確認。
                colon = InStr(cPrev, "," & cCur)
                ' A common-inlet cylinder that no waiting cradle uses is not inserted.
                If colon = 0 Then Continue For
                'すでにリストにある場合、そのシリンダ番号の位置を取得、削除して先頭に挿入する。
                cPrev = Mid(cPrev, 1, colon - 1) & Mid(cPrev, colon + 4)
                cPrev = "," & cCur & cPrev

                '電磁弁パターンも同じ位置に移す。
                sCur = Mid(sPrev, colon + 1, 3)
                sPrev = Mid(sPrev, 1, colon - 1) & Mid(sPrev, colon + 4)
                sPrev = "," & sCur & sPrev
            End If
        Next elem

        ' In auto mode, "000" entries are removed from each list independently.
        If g_InAutoProcess = True Then
            cPrev = cPrev.Replace(",000", "")
            sPrev = sPrev.Replace(",000", "")
        End If

        ' Drops the leading comma so that Split yields no empty first element.
        cPrev = Mid(cPrev, 2)
        sPrev = Mid(sPrev, 2)

        g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "シリンダ工程 (電磁弁位置) " & cPrev & "(" & sPrev & ")")
        bufAryStr = Split(cPrev, ",")
        bufStr = Split(sPrev, ",")
        ' With no cylinders, the function leaves the cradles and the table untouched and returns
        ' False.
        If cPrev = "" Then
            setSolenoidAndGas = False
        Else
            '-- Cradleの数だけループする
            For i = 0 To g_Cradles.Count - 1
                dev = g_Cradles(i).Device
                If dev IsNot Nothing Then
                    If (type = 0 And dev.Status = BaseDevice.EnumStatus.CalibrationStandby) Or _
                       (type = 1 And dev.Status = BaseDevice.EnumStatus.BumpStandby) Then
                        '-- シリンダの初期化
                        bufBase = g_Cradles(i)
                        ' Results go to buffers because idx points into the cradle's current
                        ' Order, and writing in place would overwrite entries that later k still
                        ' read.
                        Dim bk(bufAryStr.Length - 1) As SDMBASE.StructureOrder
                        Dim bkGas(bufAryStr.Length - 1) As String
                        Dim bkSens(bufAryStr.Length - 1, dev.SensorCmdCount - 1) As String
                        Dim ack As Integer
                        Dim idx As Integer
                        Dim ack2 As Integer
                        Dim ak As Integer
                        For k = 0 To bufAryStr.Length - 1
                            ack = CInt(bufAryStr(k)) - 1
                            ack2 = 0

                            idx = isApplicationCylinder(dev, ack + 1, ack2, bufStr(k))
                            ' If ack2 is positive after the call, a "0" at that position of the
                            ' pattern rejects the match.
                            If ack2 > 0 AndAlso Mid(bufStr(k), ack2, 1) = 0 Then
                                idx = -1
                            End If

                            If idx = -1 Then
                                '該当シリンダが未検索にて設定
                                bk(k).CylinderNo = 0
                                bk(k).GASsolenoid = 0
                                bk(k).solenoidPtn = "000"
                                bkGas(k) = "".PadLeft(12, "0"c)
                                For ak = 0 To dev.SensorCmdCount - 1
                                    bkSens(k, ak) = 0
                                Next
                            Else
                                bk(k).CylinderNo = bufBase.Order(idx).CylinderNo
                                bk(k).GASsolenoid = bufBase.Order(idx).GASsolenoid
                                bk(k).solenoidPtn = bufBase.Order(idx).solenoidPtn
                                bkGas(k) = bufBase.Device.CylinderGasMap(idx)
                                For ak = 0 To dev.SensorCmdCount - 1
                                    bkSens(k, ak) = bufBase.Device(idx, ak)
                                Next
                            End If
                            Debug.Print(dev.SerialNo & "=GAS" & bk(k).GASsolenoid & " " & bk(k).CylinderNo)
                        Next k
                        ' After the resize and copy, slot k of every waiting cradle's Order,
                        ' CylinderGasMap and sensor table refers to list entry k. The table loop
                        ' indexes dev.CylinderGasMap(i) and dev(i, j) on that basis.
                        bufBase.RedimOrder = bufAryStr.Length - 1
                        For k = 0 To bufAryStr.Length - 1
                            bufBase.Order(k) = bk(k)
                            bufBase.Device.CylinderGasMap(k) = bkGas(k)
                            For ak = 0 To dev.SensorCmdCount - 1
                                bufBase.Device(k, ak) = bkSens(k, ak)
                            Next
                        Next
                    End If
                End If
            Next

            Dim cylinderIdx As Integer
            Dim ptn As Integer
            Dim cyl As Integer
            Dim bfoldStat As Integer

            Dim targetSolenoidMin As Integer = getTargetSolenoidMin(type)

            ' Solenoids are chosen only outside auto mode; in auto mode the table takes them from
            ' the common inlet positions.
            If g_InAutoProcess = False Then
                '-- すべてのクレードルをループする。
                bfoldStat = 0
                For cradleNo = 0 To g_Cradles.Count - 1
                    bufBase = g_Cradles(cradleNo)
                    dev = g_Cradles(cradleNo).Device
                    If dev IsNot Nothing Then
                        If (type = 0 And dev.Status = BaseDevice.EnumStatus.CalibrationStandby) Or _
                           (type = 1 And dev.Status = BaseDevice.EnumStatus.BumpStandby) Then
                            'ループしているクレードルを処理対象にする(SCV-0213)
                            For ptn = 0 To bufBase.OrderCnt - 1
                                ' Only orders without a solenoid are filled in, so existing
                                ' assignments are kept.
                                If bufBase.Order(ptn).GASsolenoid = 0 Then
                                    cylinderIdx = bufBase.Order(ptn).CylinderNo - 1
                                    ' Placeholder slots with cylinder 0 give -1 here and are
                                    ' skipped.
                                    If cylinderIdx < 0 Then Continue For

                                    If g_Cradles(cradleNo).SolenoidCount = 1 Then
                                        ' With a single solenoid, pattern "001" maps to solenoid 3
                                        ' and any other pattern maps to solenoid 1.
                                        i = IIf(bufBase.Order(ptn).solenoidPtn = "001", 3, 1)
                                    Else
                                        If bufBase.isInAdsorbedGas(cylinderIdx) = True Then
                                            '-- 吸着ガス対策 20120420
                                            i = 3
                                        Else
                                            ' The SingleUse result picks the case: -1 for a
                                            ' dedicated cylinder, 0 for the minimum target
                                            ' solenoid, and any other value is used as the
                                            ' solenoid itself.
                                            cyl = SingleUse(dev, cylinderIdx + 1)
                                            If cyl = -1 Then
                                                '専用
                                                i = NoAssignInlet(bufBase)
                                                If i = 0 Then
                                                    'ForceだとGAS1->2->3の順になる。Goldの場合、1->3->2ではないか。
                                                    If bfoldStat > 0 Then
                                                        i = bfoldStat
                                                    Else
                                                        ' Reads the solenoid_sts flag at SolenoidCount + 3,
                                                        ' the same i + 3 offset that NoAssignInlet uses for
                                                        ' inlet i. A False flag selects 3 and a True flag
                                                        ' selects 1.
                                                        If bufBase(CType(g_Cradles.Item(cradleNo).SolenoidCount + 3, SDMBASE.solenoid_sts)) = False Then
                                                            '-- UVラインOFF時は 2->3とする
                                                            i = 3
                                                        Else
                                                            i = 1
                                                        End If
                                                    End If

                                                Else
                                                    If bfoldStat = 0 Then
                                                        If bufBase(CType(g_Cradles.Item(cradleNo).SolenoidCount + 3, SDMBASE.solenoid_sts)) = False Then
                                                            '-- UVラインOFF時は 2->3とする
                                                            i = 3
                                                        End If
                                                        ' Records the first choice, including the switch to
                                                        ' 3, for reuse by later cradles.
                                                        bfoldStat = i
                                                    End If

                                                End If
                                            ElseIf cyl = 0 Then
                                                i = targetSolenoidMin
                                            Else
                                                'SCV-0501#6ガス1以外に有るならその電磁弁をアサインする。
                                                i = cyl
                                            End If
                                        End If

                                    End If
                                    ' i is the outer loop variable reused as scratch space, which
                                    ' is possible because the earlier loop over it has finished.
                                    bufBase.GASsolenoid(ptn) = i
                                Else
                                    'シリンダ工程だから通常はこの条件を満たさない
                                End If
                            Next

                        End If
                    End If
                Next
            End If

            Try

                Dim colUV As DataColumn = Nothing
                Dim rowCYL As DataRow = Nothing
                Dim rowGAS As DataRow = Nothing
                ' The table is rebuilt from scratch on each call, and the columns for each gas are
                ' added on demand further down.
                dtbSolenoidAndGas.Rows.Clear()
                dtbSolenoidAndGas.Columns.Clear()
                dtbSolenoidAndGas.TableName = "SolenoidAndGas"
                dtbSolenoidAndGas.Columns.Add("SolenoidNo", System.Type.GetType("System.Int16"))
                dtbSolenoidAndGas.Columns.Add("CylinderName", System.Type.GetType("System.String"))
                dtbSolenoidAndGas.Columns.Add("Experation", System.Type.GetType("System.DateTime"))
                colUV = dtbSolenoidAndGas.Columns.Add("Application", System.Type.GetType("System.Int16"))
                colUV.DefaultValue = 0
                dtbSolenoidAndGas.Columns.Add("CylinderIdx", System.Type.GetType("System.Int16"))
                dtbSolenoidAndGas.Columns.Add("AirFlush", System.Type.GetType("System.Int16"))
                dtbSolenoidAndGas.Columns.Add("AirPurge", System.Type.GetType("System.Int16"))
                dtbSolenoidAndGas.Columns.Add("BumpGasSuction", System.Type.GetType("System.Int16"))
                dtbSolenoidAndGas.Columns.Add("CalGasSuction", System.Type.GetType("System.Int16"))

                '-- i:Cylinder番号のループを行
                For i = 0 To bufAryStr.Length - 1
                    cyl = CInt(bufAryStr(i)) - 1
                    If g_InAutoProcess = False Then
                        ' In manual mode the solenoid comes from the first waiting cradle whose
                        ' order matches both the cylinder and the pattern; in auto mode it comes
                        ' from the cylinder's common inlet position.
                        sol = getCylinderSolenoid(cyl + 1, type, bufStr(i))
                    Else
                        sol = getCylinderSolenoid(cyl + 1)
                    End If

                    ' List entries whose solenoid is 0 get no row.
                    If sol > 0 Then
                        'シリンダー基本情報を記録。
                        rowCYL = dtbSolenoidAndGas.NewRow
                        With g_Setting.CommonCylinder(cyl)
                            ' The stored value is one more than the solenoid number.
                            rowCYL("SolenoidNo") = sol + 1
                            rowCYL("CylinderName") = .CylinderName
                            rowCYL("Experation") = .YYYMMDD
                            rowCYL("Application") = 1
                            rowCYL("CylinderIdx") = cyl
                            rowCYL("AirFlush") = .AirFlush
                            rowCYL("AirPurge") = .AirPurge
                            rowCYL("BumpGasSuction") = .BumpGasSuction
                            rowCYL("CalGasSuction") = .CalGasSuction
                        End With
                        dtbSolenoidAndGas.Rows.Add(rowCYL)

                        'シリンダーに対してサポートするクレードルをサーチ
                        'シリンダー個別のガスが検知対象か否かを記録する。
                        For cradleNo = 0 To g_Cradles.Count - 1
                            dev = g_Cradles(cradleNo).Device
                            If dev IsNot Nothing Then
                                If (type = 0 And dev.Status = BaseDevice.EnumStatus.CalibrationStandby) Or _
                                   (type = 1 And dev.Status = BaseDevice.EnumStatus.BumpStandby) Then
                                    ' sol is reused here, and only cradles for which
                                    ' isApplicationCylinder does not return -1 contribute
                                    ' readings.
                                    sol = isApplicationCylinder(dev, cyl + 1)
                                    If sol = -1 Then
                                        Continue For
                                    End If
                                    For j = 0 To dev.SensorCmdCount - 1
                                        Dim gasCombination As BaseCommunication.StructureCommandResponse7
                                        gasCombination = dev.GasCombination
                                        ' A reading is taken only when sensor j is present on the
                                        ' device and position j of this entry's gas map is "1".
                                        If gasCombination.Read.Sensor(j) > 0 Then
                                            If Mid(dev.CylinderGasMap(i), j + 1, 1) = "1" Then
                                                bufBase = g_Cradles(cradleNo)
                                                Dim bufCylOrder As SDMBASE.CZdata
                                                bufCylOrder = bufBase.CylinderOrder
                                                CurCylName = Trim(bufCylOrder.Gas(j).Gasname)
                                                ' A name of all asterisks is skipped.
                                                If CurCylName <> "**********" Then
                                                    ' The value and threshold columns are created when a
                                                    ' gas is first seen; isExist compares names
                                                    ' case-insensitively after trimming.
                                                    If isExist(CurCylName) = False Then
                                                        colUV = dtbSolenoidAndGas.Columns.Add(CurCylName, System.Type.GetType("System.Single"))
                                                        colUV.DefaultValue = -1
                                                        colUV = dtbSolenoidAndGas.Columns.Add(CurCylName & "_Threshold", System.Type.GetType("System.Int16"))
                                                        colUV.DefaultValue = 0
                                                    End If
                                                    ' Scales the raw reading by the gas's decimal
                                                    ' places; for example, raw 125 with point 1 gives
                                                    ' 12.5. If several cradles report the same gas, the
                                                    ' last cradle in g_Cradles order overwrites the
                                                    ' value.
                                                    rowCYL.Item(CurCylName) = CInt(dev(i, j)) * (0.1 ^ bufBase.CylinderOrder.Gas(j).point)
                                                    rowCYL.Item(CurCylName & "_Threshold") = getGasThreshold(cyl, CurCylName)
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                Next
                ' Logs each waiting cradle's flags and its realigned orders after assignment.
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "=========")
                For i = 0 To g_Cradles.Count - 1
                    dev = g_Cradles(i).Device
                    If dev IsNot Nothing Then
                        If (type = 0 And dev.Status = BaseDevice.EnumStatus.CalibrationStandby) Or _
                           (type = 1 And dev.Status = BaseDevice.EnumStatus.BumpStandby) Then
                            bufBase = g_Cradles(i)
                            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SerialNo=" & bufBase.Device.SerialNo)
                            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "UV=" & bufBase.SolenoidCount)
                            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "DB(GAS1)=" & bufBase(SDMBASE.solenoid_sts.Solenoid1))
                            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "DB(GAS2)=" & bufBase(SDMBASE.solenoid_sts.Solenoid2))
                            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "DB(GAS3)=" & bufBase(SDMBASE.solenoid_sts.Solenoid3))
                            For k = 0 To bufBase.OrderCnt - 1
                                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "CylinderNo=" & bufBase.Order(k).CylinderNo)
                                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "GASsolenoid=" & bufBase.Order(k).GASsolenoid)
                                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "CylinderGasMap=" & bufBase.Device.CylinderGasMap(k))
                            Next
                        End If
                    End If
                Next

                bResult = True

            Catch ex As Exception
                ' On any exception the message and stack trace are logged and the result is False.
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                bResult = False

            End Try

        End If

        ' bResult is also False when cPrev was empty, because it is never set on that path.
        setSolenoidAndGas = bResult

    End Function

    ''' <summary>
    ''' 指定ガスに対応するGasThreshold(許容量)を取得する
    ''' </summary>
    ''' <param name="cidx">シリンダ配置</param>
    ''' <param name="GasName">ガスの化学記号</param>
    ''' <returns>The Gas Threshold.</returns>
    ''' <remarks></remarks>
    Friend Function getGasThreshold(ByVal cidx As Integer, ByVal GasName As String) As Integer
        ' The global BumpTestThreshold is returned when the gas is not found among the cylinder's
        ' six gas slots.
        getGasThreshold = g_Setting.BumpTestThreshold
        Dim gas As SDMBASE.strCylinderGas
        For i As Integer = 0 To 5
            gas = g_Setting.CommonCylinderGas(cidx, i)

            If Trim(GasName) = Trim(gas.GasName) Then
                ' The first slot whose name matches after trimming decides. An allowance of 0
                ' falls back to the global value; for example, allowance 50 returns 50 and
                ' allowance 0 returns BumpTestThreshold.
                getGasThreshold = IIf(gas.allowance <> 0, gas.allowance, g_Setting.BumpTestThreshold)
                g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "getGasThreshold(" & cidx & "," & GasName & ") " & gas.allowance)
                Exit Function
            End If
        Next
    End Function


    ''' <summary>
    ''' Returns the first inlet from 1 to 3 whose flag at offset i + 3 is set, that no order of this
    ''' cradle uses, and that is not reserved as a common inlet. Returns 0 if no inlet qualifies.
    ''' </summary>
    Friend Function NoAssignInlet(ByVal cradle As SDMBASE) As Integer

        NoAssignInlet = 0

        For i As Integer = 1 To 3
            ' The i + 3 offset maps inlet 1 to 3 onto the matching solenoid_sts entries.
            If cradle(CType(i + 3, SDMBASE.solenoid_sts)) = True Then
                Dim CommonAssignment As Boolean = False
                For j As Integer = 0 To cradle.OrderCnt - 1
                    If cradle.Order(j).GASsolenoid = i Then
                        CommonAssignment = True
                        Exit For
                    End If
                Next

                If CommonAssignment = False Then
                    ' An inlet that holds a common-inlet cylinder is never returned.
                    If g_Setting.CommonInlet(i - 1) = 0 Then
                        NoAssignInlet = i
                        Exit For
                    End If
                End If
            End If
        Next
    End Function


    ''' <summary>
    ''' 今ストックされているガスで指定シリンダを使用するときの
    ''' 必要なソレノイド番号
    ''' </summary>
    ''' <param name="Cno">1～9のシリンダ番号</param>
    ''' <returns>0：該当シリンダなし、>0は電磁弁番号</returns>
    ''' <remarks>最優先順位であるCradle1から該当シリンダを探す</remarks>
    Friend Function getCylinderSolenoid(ByVal Cno As Integer, ByVal type As Integer, ByVal ptn As String) As Integer

        ' Cradles are scanned in g_Cradles order, so the first waiting cradle with a matching
        ' order decides. The value returned may be 0 if that order has no solenoid.
        getCylinderSolenoid = 0
        For cradleNo As Integer = 0 To g_Cradles.Count - 1
            Dim dev As BaseDevice = g_Cradles(cradleNo).Device
            If dev IsNot Nothing Then
                If (type = 0 And dev.Status = BaseDevice.EnumStatus.CalibrationStandby) Or _
                   (type = 1 And dev.Status = BaseDevice.EnumStatus.BumpStandby) Then
                    Dim bufBase As SDMBASE = g_Cradles(cradleNo)
                    For i As Integer = 0 To bufBase.OrderCnt - 1
                        ' Both the cylinder number and the exact pattern text must match, which
                        ' separates entries for the same cylinder with different patterns.
                        If bufBase.Order(i).CylinderNo = Cno And bufBase.Order(i).solenoidPtn = ptn Then
                            getCylinderSolenoid = bufBase.Order(i).GASsolenoid
                            Exit Function
                        End If
                    Next
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' 指定シリンダーNoに共通インレットアサイン状態で供給される電磁弁番号
    ''' </summary>
    ''' <param name="Cno">シリンダー番号</param>
    ''' <returns>電磁弁番号</returns>
    ''' <remarks></remarks>
    Friend Function getCylinderSolenoid(ByVal Cno As Integer) As Integer
        ' Returns the 1-based position of Cno in CommonInlet, or 0 if it is absent. A Cno of 0
        ' matches the first slot that holds 0.
        getCylinderSolenoid = 0
        For i As Integer = 1 To 3
            If g_Setting.CommonInlet(i - 1) = Cno Then
                getCylinderSolenoid = i
                Exit Function
            End If
        Next
    End Function

    ''' <summary>
    ''' Column names are compared case-insensitively after trimming, so "co" and "CO " count as the
    ''' same column.
    ''' </summary>
    Private Function isExist(ByVal colName As String) As Boolean
        isExist = False
        For i As Integer = 0 To dtbSolenoidAndGas.Columns.Count - 1
            If Trim(colName.ToUpper) = Trim(dtbSolenoidAndGas.Columns(i).ColumnName.ToUpper) Then
                isExist = True
                Exit Function
            End If
        Next i
    End Function

End Class
