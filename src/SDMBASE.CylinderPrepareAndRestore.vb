' Prepares the cradle's cylinder setup by sending inlet and cylinder settings inside a session
' that is opened with CylinderOrderCtrl("S") and closed with "E" in a Finally block. It then reads
' back the sensor order and builds two things from it: the step table mOrder and the per-step gas
' map on Device. PrepareCZY packs each cylinder and its six gases into one record, and sends an
' extra "Z" command and calls UseItRead before the order is read. PrepareCZ writes cylinder
' headers and gases as separate records. Both store their outcome in m_PrepareResult and clear
' m_EnablePrepare. ReadCradle3 restores the cylinder, gas and inlet arrays from their backup
' arrays.
Partial Public Class SDMBASE
    Inherits BaseCradle
    Private Function PrepareCZY() As Boolean

        Dim Ret As Integer
        Ret = CylinderOrderCtrl("S")
        ' A failed "S" returns before the Try, so no "E" is sent for a session that never opened.
        If Ret <> 0 Then m_PrepareResult = False : Return False
        Dim intIdx As Integer
        Dim intIdx1 As Integer
        Dim Result As Boolean

        Try

            For intIdx = 0 To 2
                ' Inlets 1 to 3 follow the states cast from values 4 to 6. An inlet whose state is
                ' off is written as 0 rather than its configured setting.
                If Me(CType(intIdx + 4, solenoid_sts)) = False Then
                    Ret = InletWrite(intIdx + 1, 0)
                Else
                    Ret = InletWrite(intIdx + 1, g_Setting.CommonInlet(intIdx))
                End If

                If Ret <> 0 Then m_PrepareResult = False : Return False
            Next
            ' After the loop intIdx is 3, so this writes inlet 4 from the fourth common inlet
            ' setting regardless of any state.
            Ret = InletWrite(intIdx + 1, g_Setting.CommonInlet(3)) '常にAIR
            If Ret <> 0 Then m_PrepareResult = False : Return False

            Dim Gas As strCylinderGas
            Dim Cylinder As StructureCylinder
            Dim Buf As String

            For intIdx = 0 To 11
                Cylinder = g_Setting.CommonCylinder(intIdx)
                ' The record begins with three 0/1 flags. For example, a valid real-gas cylinder
                ' without SH starts as "1,1,0,", followed by the two limits right-aligned to 9
                ' characters.
                Buf = CInt(IIf(Cylinder.valid, 1, 0)).ToString & ","
                Buf &= CInt(IIf(Cylinder.RealGas, 1, 0)).ToString & ","
                Buf &= CInt(IIf(Cylinder.SH, 1, 0)).ToString & ","
                Buf &= Cylinder.SHupperlimit.PadLeft(9) & ","
                Buf &= Cylinder.SHunderlimit.PadLeft(9)

                ' Each of the six gases appends its name padded to 10, the formatted concentration
                ' right-aligned to 10, and the unit padded to 4. The result is one comma-separated
                ' record per cylinder.
                For intIdx1 = 0 To 5
                    Gas = g_Setting.CommonCylinderGas(intIdx, intIdx1)
                    Buf &= "," & Gas.GasName.PadRight(10)
                    Buf &= "," & g_ClsOther.GasValueAtFormatSendPoint(True, Gas.concentration, 4, 5).PadLeft(10)
                    Buf &= "," & Gas.unit.PadRight(4)
                Next
                Ret = CylinderWriteY(intIdx + 1, Buf)

                ' Returning from inside the Try still runs the Finally, so "E" is sent and
                ' m_EnablePrepare is cleared.
                If Ret <> 0 Then m_PrepareResult = False : Return False
            Next

            Ret = CylinderOrderCtrl("Z")

            If Ret <> 0 Then m_PrepareResult = False : Return False
            Ret = CylinderOrderRead()
            If Ret <> 0 Then m_PrepareResult = False : Return False

            Dim strSensorOrder As String = CylinderOrder.SensorOrder
            UseItRead()
            Dim sensorNo As Integer
            m_applyAll = True
            ' m_applyAll stays True only if every sensor with a nonzero m_LZ entry also has a
            ' nonzero step in the order string.
            For sensorNo = 1 To Device.SensorCount
                If Mid(strSensorOrder, sensorNo, 1) = 0 And m_LZ(sensorNo - 1) <> 0 Then
                    m_applyAll = False
                    Exit For
                End If
            Next

            Dim stepNo As Integer
            Dim Addr As Integer
            Dim gasMap As String
            Dim OrderCnt As Integer = 0
            ReDim mOrder(11)
            Device.CylinderGasMapRedim(11)

            '初期化
            For intIdx = 0 To 11
                ' Each step's map starts as twelve "0" characters, and every Device cell is
                ' emptied. Steps that no sensor uses therefore carry no stale data.
                Device.CylinderGasMap(intIdx) = "".PadLeft(12, "0"c)
                For intIdx1 = 0 To 11
                    Device(intIdx, intIdx1) = ""
                Next
            Next
            'SFのシリンダ指示を取り出す
            For sensorNo = 1 To Device.SensorCmdCount
                ' Each order character is read as a hex step number, with 0 meaning unused. For
                ' example, "0120…" puts sensor 2 on step 1 and sensor 3 on step 2, which gives
                ' OrderCnt = 2.
                stepNo = CInt("&H" & Mid(strSensorOrder, sensorNo, 1))
                If stepNo <> 0 Then
                    OrderCnt = Math.Max(OrderCnt, stepNo)
                    Addr = stepNo - 1
                    mOrder(Addr).CylinderNo = CylinderOrder.Gas(sensorNo - 1).cylinderNo

                    gasMap = Device.CylinderGasMap(Addr)
                    ' The sensor's position in the step's map is set to "1". For example, sensor 3
                    ' turns "000000000000" into "001000000000".
                    Device.CylinderGasMap(Addr) = Mid(gasMap, 1, sensorNo - 1) & "1" & Mid(gasMap, sensorNo + 1)
                    Device(Addr, sensorNo - 1) = CylinderOrder.Gas(sensorNo - 1).concentration
                    mOrder(Addr).GASsolenoid = 0
                    ' Three characters record Solenoid1 to Solenoid3. For example, only 1 and 3 on
                    ' gives "101".
                    mOrder(Addr).solenoidPtn = IIf(Me(solenoid_sts.Solenoid1), "1", "0") & _
                                      IIf(Me(solenoid_sts.Solenoid2), "1", "0") & _
                                      IIf(Me(solenoid_sts.Solenoid3), "1", "0")
                    Debug.Print("CZY " & mOrder(Addr).solenoidPtn)
                    'シリンダNoのGasを取り出す
                    For intIdx = 0 To 2
                        ' The first enabled inlet whose stored cylinder matches this sensor's
                        ' cylinder sets GASsolenoid to 1 to 3. If none matches, it stays 0.
                        If Me(CType(intIdx + 4, solenoid_sts)) Then
                            If Inlet(intIdx) = CylinderOrder.Gas(sensorNo - 1).cylinderNo Then
                                mOrder(Addr).GASsolenoid = intIdx + 1
                                Debug.Print(Device.SerialNumber.Read & " GAS" & mOrder(Addr).GASsolenoid)
                                Exit For
                            End If
                        End If
                    Next
                End If
            Next

            ' Trims mOrder to the highest step used. If no step was found, OrderCnt - 1 is -1 and
            ' the array becomes empty.
            ReDim Preserve mOrder(OrderCnt - 1)
            mOrderCnt = OrderCnt
            Result = True

        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
        Finally
            ' This runs on success, on an exception and on early returns after "S". A failed "E"
            ' turns an otherwise successful preparation into False.
            Ret = CylinderOrderCtrl("E")
            If Ret <> 0 Then Result = False
            m_EnablePrepare = False
        End Try
        ' Reached only when the Try completes or throws. An exception leaves Result False after
        ' logging.
        m_PrepareResult = Result
        Return Result

    End Function
    Private Function PrepareCZ() As Boolean

        Dim Ret As Integer
        Ret = CylinderOrderCtrl("S")
        If Ret <> 0 Then m_PrepareResult = False : Return False
        Dim intIdx As Integer
        Dim intIdx1 As Integer
        Dim Result As Boolean

        Try

            For intIdx = 0 To 2
                If Me(CType(intIdx + 4, solenoid_sts)) = False Then
                    Ret = InletWrite(intIdx + 1, 0)
                Else
                    Ret = InletWrite(intIdx + 1, g_Setting.CommonInlet(intIdx))
                End If

                If Ret <> 0 Then m_PrepareResult = False : Return False
            Next
            ' As in PrepareCZY, intIdx is 3 after the loop, so this targets inlet 4.
            Ret = InletWrite(intIdx + 1, g_Setting.CommonInlet(3)) '常にAIR
            If Ret <> 0 Then m_PrepareResult = False : Return False

            Dim Gas As strCylinderGas
            Dim Cylinder As StructureCylinder
            Dim Buf As String

            For intIdx = 0 To 11
                Cylinder = g_Setting.CommonCylinder(intIdx)
                Buf = Cylinder.CylinderName.PadRight(10) & ","
                Buf &= Cylinder.PNo.PadRight(20) & ","
                Buf &= Cylinder.SNo.PadRight(20) & ","

                ' The date field is the last three digits of the year followed by two-digit month
                ' and day, seven characters in all.
                Buf &= Right(Year(Cylinder.YYYMMDD), 3) & Format(Cylinder.YYYMMDD, "MMdd") & ","

                Buf &= CInt(IIf(Cylinder.valid, 1, 0)).ToString & ","
                Buf &= CInt(IIf(Cylinder.RealGas, 1, 0)).ToString & ","
                ' The six timing and suction values are each right-aligned to 3 characters between
                ' the flags and the SH fields.
                Buf &= CStr(Cylinder.AirFlush).PadLeft(3) & ","
                Buf &= CStr(Cylinder.AirPurge).PadLeft(3) & ","
                Buf &= CStr(Cylinder.BumpGasSuction).PadLeft(3) & ","
                Buf &= CStr(Cylinder.CalGasSuction).PadLeft(3) & ","
                Buf &= CStr(Cylinder.GasRetentionSuction).PadLeft(3) & ","
                Buf &= CStr(Cylinder.GasResidenceTime).PadLeft(3) & ","
                Buf &= CInt(IIf(Cylinder.SH, 1, 0)).ToString & ","
                Buf &= Cylinder.SHupperlimit.PadLeft(9) & ","
                Buf &= Cylinder.SHunderlimit.PadLeft(9)
                Ret = CylinderWrite(intIdx + 1, Buf)

                If Ret <> 0 Then m_PrepareResult = False : Return False
            Next


            For intIdx = 0 To 11
                For intIdx1 = 0 To 5
                    Gas = g_Setting.CommonCylinderGas(intIdx, intIdx1)
                    ' Each gas is sent as its own record addressed by cylinder and gas position,
                    ' both 1-based. Unlike PrepareCZY, the record adds the allowance padded to 3.
                    Buf = Gas.GasName.PadRight(10)
                    Buf &= "," & g_ClsOther.GasValueAtFormatSendPoint(True, Gas.concentration, 4, 5).PadLeft(10)
                    Buf &= "," & Gas.unit.PadRight(4)
                    Buf &= "," & CStr(Gas.allowance).PadLeft(3)
                    Ret = CylinderGasWrite(intIdx + 1, intIdx1 + 1, Buf)

                    If Ret <> 0 Then m_PrepareResult = False : Return False
                Next
            Next
            ' No "Z" command or UseItRead precedes the order read in this variant.
            Ret = CylinderOrderRead()
            If Ret <> 0 Then m_PrepareResult = False : Return False

            Dim strSensorOrder As String = CylinderOrder.SensorOrder
            Dim sensorNo As Integer
            m_applyAll = True
            For sensorNo = 1 To Device.SensorCount
                If Mid(strSensorOrder, sensorNo, 1) = 0 And m_LZ(sensorNo - 1) <> 0 Then
                    m_applyAll = False
                    Exit For
                End If
            Next

            Dim stepNo As Integer
            Dim Addr As Integer
            Dim gasMap As String
            Dim OrderCnt As Integer = 0
            ReDim mOrder(11)
            Device.CylinderGasMapRedim(11)

            '初期化
            For intIdx = 0 To 11
                Device.CylinderGasMap(intIdx) = "".PadLeft(12, "0"c)
                For intIdx1 = 0 To 11
                    Device(intIdx, intIdx1) = ""
                Next
            Next
            'SFのシリンダ指示を取り出す
            For sensorNo = 1 To Device.SensorCmdCount
                stepNo = CInt("&H" & Mid(strSensorOrder, sensorNo, 1))
                If stepNo <> 0 Then
                    OrderCnt = Math.Max(OrderCnt, stepNo)
                    Addr = stepNo - 1
                    mOrder(Addr).CylinderNo = CylinderOrder.Gas(sensorNo - 1).cylinderNo

                    gasMap = Device.CylinderGasMap(Addr)
                    Device.CylinderGasMap(Addr) = Mid(gasMap, 1, sensorNo - 1) & "1" & Mid(gasMap, sensorNo + 1)
                    Device(Addr, sensorNo - 1) = CylinderOrder.Gas(sensorNo - 1).concentration
                    ' This variant builds no solenoidPtn and does not update mOrderCnt.
                    mOrder(Addr).GASsolenoid = 0

                    'シリンダNoのGasを取り出す
                    For intIdx = 0 To 2
                        If Me(CType(intIdx + 4, solenoid_sts)) Then
                            If Inlet(intIdx) = CylinderOrder.Gas(sensorNo - 1).cylinderNo Then
                                mOrder(Addr).GASsolenoid = intIdx + 1
                                Exit For
                            End If
                        End If
                    Next
                End If
            Next

            ReDim Preserve mOrder(OrderCnt - 1)
            Result = True

        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
        Finally
            Ret = CylinderOrderCtrl("E")
            If Ret <> 0 Then Result = False
            m_EnablePrepare = False
        End Try
        m_PrepareResult = Result
        Return Result

    End Function
    Friend Sub ReadCradle3()

        Try
            Dim VL As Integer
            Dim VL1 As Integer
            ' Copies back all 12 cylinders, the 12×6 gas entries and the 4 inlets from their
            ' backup arrays by 0-based index.
            For VL = 1 To 12 : m_Cylinder(VL - 1) = m_CylinderBackup(VL - 1) : Next
            For VL = 1 To 12
                For VL1 = 1 To 6 : m_CylinderGas(VL - 1, VL1 - 1) = m_CylinderGasBackup(VL - 1, VL1 - 1) : Next
            Next
            For VL = 1 To 4 : m_Inlet(VL - 1) = m_InletBackup(VL - 1) : Next

        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
        Finally
            ' The debug entry is written whether or not the restore threw.
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.DEBUG, "復元")
        End Try
    End Sub
End Class
