' Abstract base for a docking cradle reached over a serial link. The constructors pass port, baud
' rate and parity on to BaseCommunication. Subclasses implement the command functions; these fill
' the protected response fields, which read-only properties then expose. ReadCradle identifies the
' cradle and gives it a display address from the M_CRADLE table. BatteryCheck, AutoCheck and
' AutoPowerOff act on one docked device and drive its status, the cradle LEDs and the main form's
' log and list. Most of these routines treat a nonzero command result as failure. BatteryCheck,
' AutoCheck and AutoPowerOff raise Message573 for it, while ReadCradle raises it only for
' ManufactureNumberRead's -9.
Imports DockingE2.General
Imports Cradle = DockingE2.BaseCradle

Public MustInherit Class BaseCradle
    Inherits BaseCommunication

    ''' <summary>
    ''' Holds the two strings of the temperature and humidity response, stored in m_TemperHumid and
    ''' exposed through TemperHumid.
    ''' </summary>
    Public Structure StructureCommandResponse53
        Public Data1 As String
        Public Data2 As String
    End Structure

    ''' <summary>
    ''' Polling state. The thread is only read here (PolingThread, AbortPolling); EnablePolling only
    ''' sets the flag and logs the change.
    ''' </summary>
    Protected m_PollingThread As System.Threading.Thread
    Protected m_Polling As Boolean
    Protected m_IsSelected As Boolean = False
    Protected m_booleanTmp As Boolean
    Protected m_EnablePrepare As Boolean
    Protected m_PrepareResult As Boolean
    Protected m_applyAll As Boolean
    ''' <summary>
    ''' Display address of this cradle. ReadCradle sets it from DISPLAY_ORDER in M_CRADLE, and it
    ''' stays 0 until then; several error messages quote it.
    ''' </summary>
    Protected m_Address As Short = 0
    Protected m_DeviceId As String
    Protected m_CommPort As String
    Protected m_Confirm As Boolean

    Protected m_SolenoidCount As Short
    ''' <summary>
    ''' Values 0 to 2 follow the original comments: normal, error, reset in progress.
    ''' </summary>
    Public Enum EnumStatus
        STS_NORMAL = 0  '正常
        STS_ERROR = 1   'エラー
        STS_RESET = 2   'リセット処理中
        STS_COPY = 3
        STS_FAILURE = 4
        STS_GO_OFF = 5
    End Enum
    ''' <summary>
    ''' DuplicateSerialNo is the only negative value; the others count up from zero.
    ''' </summary>
    Public Enum EnumErrString As Integer
        DuplicateSerialNo = -1
        Standby = &H0
        none = &H1
        Connection_Closed = &H2
    End Enum
    ''' <summary>
    ''' BatteryCheck compares ChargeState.State and LastState against these values to decide whether
    ''' to stop charging or log a new charge.
    ''' </summary>
    Public Enum EnumChargeState
        Off = 0
        NoConnection
        Charge
        ChargeOk
        Fail
    End Enum
    Public Enum EnumLED As Integer
        OFF = 0
        ORANGE = 1
        BLINK_ORANGE = 2
        GREEN = 3
        BLINK_GREEN = 4
        RED = 5
        BLINK_RED = 6
    End Enum
    Public Enum EnumLEDPosition As Integer
        POWER = 1
        COPY = 2
        CAL = 3
        BUMP = 4
        ALARM = 5
    End Enum
    ''' <summary>
    ''' Backing fields for the command responses. The shown code declares and exposes them;
    ''' BatteryCheck and ReadCradle read ChargeState and SerialNumber right after the matching
    ''' command call.
    ''' </summary>
    Protected m_CradleStatus As EnumStatus
    Protected m_CradleErrString As EnumErrString
    Protected m_Model As String
    Protected m_CradleErrorCount As Short
    Protected m_Devices As BaseDevice
    Protected m_PCDisp As Boolean

    Protected m_ElectromagneticValveControl As StructureCommandResponse3
    Protected m_DeviceConnectionConfirm As StructureCommandResponse9
    Protected m_CradleLED As StructureCommandResponse4
    Protected m_BalvePompCradle As StructureCommandResponse4
    Protected m_SerialNumber As StructureCommandResponse9
    Protected m_ManufactureNumber As StructureCommandResponse3
    Protected m_RomNumber As StructureCommandResponse9
    Protected m_SUMValue As StructureCommandResponse9
    Protected m_InstrumentDisplayData As String
    Protected m_ADValue As StructureCommandResponse42
    Protected m_CoverLever As String
    Protected m_ChargeState As StructureCommandResponse37
    Friend m_PhotoSensorCount As Short
    Protected m_AlarmCheckThreshold As StructureCommandResponse29
    Protected m_FlowVolumeThreshold As StructureCommandResponse21
    Protected m_FlowVolume As StructureCommandResponse21
    Protected m_TemperHumid As StructureCommandResponse53

#Region "constructor"
    ''' <summary>
    ''' Leaves m_CommPort as Nothing; the CommPort setter is the only other place it is assigned.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal pt As String)
        MyBase.New(pt)
        m_CommPort = pt
    End Sub
    ''' <summary>
    ''' Passes the port settings to BaseCommunication and also keeps the port name locally for log
    ''' messages.
    ''' </summary>
    Public Sub New( _
       ByVal pt As String, _
       ByVal BaudRate As Integer, _
       ByVal parity As String _
    )
        MyBase.New(pt, BaudRate, parity)

        m_CommPort = pt
    End Sub
#End Region

#Region "property"
    Public Property IsSelected As Boolean
        Get
            Return Me.m_IsSelected
        End Get
        Set(value As Boolean)
            Me.m_IsSelected = value
        End Set
    End Property

    Public Property DeviceID As String 'Cradle ID
        Get
            Return Me.m_DeviceId
        End Get
        Set(value As String)
            Me.m_DeviceId = value
        End Set
    End Property

    Public Property CommPort As String
        Get
            Return m_CommPort
        End Get
        Set(value As String)
            m_CommPort = value
            Me.PortName = value
        End Set
    End Property

    Public Property Confirm As Boolean
        Get
            Return m_Confirm
        End Get
        Set(value As Boolean)
            m_Confirm = value
        End Set
    End Property

    Public Property Device As BaseDevice
        Get
            Return m_Devices
        End Get
        Set(value As BaseDevice)
            m_Devices = value
        End Set
    End Property

    Public ReadOnly Property Address As Short
        Get
            Return m_Address
        End Get
    End Property

    Public ReadOnly Property SolenoidCount As Short
        Get
            Return m_SolenoidCount
        End Get
    End Property

    Public Property CradleErrorCount As Short
        Get
            Return Me.m_CradleErrorCount
        End Get
        Set(value As Short)
            Me.m_CradleErrorCount = value
        End Set
    End Property

    Public Property CradleStatus As EnumStatus
        Get
            Return Me.m_CradleStatus
        End Get
        Set(value As EnumStatus)
            Me.m_CradleStatus = value
        End Set
    End Property

    Public Property CradleErrString As EnumErrString
        Get
            Return Me.m_CradleErrString
        End Get
        Set(value As EnumErrString)
            Me.m_CradleErrString = value
        End Set
    End Property

    Public ReadOnly Property Model As String
        Get
            Return Me.m_Model
        End Get
    End Property

    Public Property booleanTmp As Boolean
        Get
            Return m_booleanTmp
        End Get
        Set(value As Boolean)
            m_booleanTmp = value
        End Set
    End Property

    Public Property EnablePrepare As Boolean
        Get
            Return Me.m_EnablePrepare
        End Get
        Set(value As Boolean)
            m_EnablePrepare = value
            If value = True Then
                m_PrepareResult = True
            End If
        End Set
    End Property

    Public Property PrepareResult As Boolean
        Get
            Return Me.m_PrepareResult
        End Get
        Set(value As Boolean)
            Me.m_PrepareResult = value
        End Set
    End Property

    Public Property applyAll As Boolean
        Get
            Return Me.m_applyAll
        End Get
        Set(value As Boolean)
            m_applyAll = value
        End Set
    End Property

    Public Property EnablePolling As Boolean
        Get
            Return Me.m_Polling
        End Get
        Set(value As Boolean)
            m_Polling = value
            If value = True Then
                debugCommanIn("Cポーリング開始")
            Else
                debugCommanIn("Cポーリング停止")
            End If
        End Set
    End Property

    Public ReadOnly Property PolingThread As Threading.Thread
        Get
            Return m_PollingThread
        End Get
    End Property

    Public ReadOnly Property isPCDisp As Boolean
        Get
            Return Me.m_PCDisp
        End Get
    End Property

    Public ReadOnly Property ElectromagneticValveControl() As StructureCommandResponse3
        Get
            Return m_ElectromagneticValveControl
        End Get
    End Property

    Public ReadOnly Property DeviceConnectionConfirm() As StructureCommandResponse9
        Get
            Return m_DeviceConnectionConfirm
        End Get
    End Property

    Public ReadOnly Property CradleLED() As StructureCommandResponse4
        Get
            Return m_CradleLED
        End Get
    End Property

    Public ReadOnly Property BalvePompCradle() As StructureCommandResponse4
        Get
            Return m_BalvePompCradle
        End Get
    End Property

    Public ReadOnly Property SerialNumber() As StructureCommandResponse9
        Get
            Return m_SerialNumber
        End Get
    End Property

    Public ReadOnly Property ManufactureNumber() As StructureCommandResponse3
        Get
            Return m_ManufactureNumber
        End Get
    End Property

    Public ReadOnly Property RomNumber() As StructureCommandResponse9
        Get
            Return m_RomNumber
        End Get
    End Property

    Public ReadOnly Property SUMValue() As StructureCommandResponse9
        Get
            Return m_SUMValue
        End Get
    End Property

    Public ReadOnly Property ADValue() As StructureCommandResponse42
        Get
            Return m_ADValue
        End Get
    End Property

    Public ReadOnly Property CoverLever() As String
        Get
            Return m_CoverLever
        End Get
    End Property

    Public ReadOnly Property ChargeState() As StructureCommandResponse37
        Get
            Return m_ChargeState
        End Get
    End Property

    Public Property PhotoSensorCount() As Short
        Get
            Return m_PhotoSensorCount
        End Get
        Set(ByVal Value As Short)
            m_PhotoSensorCount = Value
        End Set
    End Property

#End Region

#Region "Mothod"
    ''' <summary>
    ''' Aborts the polling thread and logs it. Any exception is caught and dropped, including the
    ''' NullReferenceException thrown when no thread was ever assigned, so callers never see a
    ''' failure.
    ''' </summary>
    Friend Sub AbortPolling()
        Try
            m_PollingThread.Abort()
            g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "★Cradle " + m_CommPort + " Polling Aborted")
        Catch ex As UnauthorizedAccessException
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Checks a device's battery or charging progress. First reads the device A/D values; a failed
    ''' read raises Message573 with the cradle address. A device that is not charging gets a
    ''' low-battery test by model. A charging device gets its charge state polled from the cradle
    ''' instead.
    ''' </summary>
    Friend Sub BatteryCheck(ByVal oldDev As BaseDevice)
        Dim logString As String
        Dim ret As Integer = oldDev.ADValueRead()

        If ret <> 0 Then
            logString = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), m_Address)
            Err.Raise(vbObjectError + 513, , logString)
        End If
        g_MainForm.WriteLogList(2, oldDev.SerialNo & " A/D ch0 =" & oldDev.ADValue.Read.Ch(0))
        ' GX-Force devices are skipped on purpose; the low-battery test runs only for models that
        ' is04 or isGW3 accept.
        If oldDev.Status <> BaseDevice.EnumStatus.Charge Then
            If oldDev.Model = "GX-Force" Then
                '何もしない
            ElseIf is04(oldDev.Model) Or isGW3(oldDev.Model) Then '04-L add
                'A/D変換ｘ２にて残量チェック。=真が14000=1ヶ月
                Dim logAlkali As Short
                Dim logAD0002 As Short

                logAlkali = oldDev.BatteryErrorAlkali
                ' Channel 0 is a hex string, converted then doubled before the compare. Example:
                ' "1000" gives 4096, then 8192. If that is below BatteryErrorAlkali, the device is
                ' marked BatteryFail with err -6 and the list is refreshed.
                logAD0002 = CShort("&H" & oldDev.ADValue.Read.Ch(0)) * 2
                If logAD0002 < logAlkali Then
                    logString = g_ClsStringHandler.FormatMessage( _
                        g_ClsAppMessage.GetMessage("Message112"), Trim(oldDev.SerialNo))
                    g_MainForm.WriteLogList(1, logString)
                    g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "Low Battery " & logAlkali & ">" & logAD0002)
                    oldDev.Status = BaseDevice.EnumStatus.BatteryFail
                    oldDev.err = -6
                    g_MainForm.RefreshDeviceList()
                End If
            End If
        Else
            ' While charging, the cradle's charge state must be read fresh, because the checks
            ' below use ChargeState as left by ChargeStateRead.
            ret = ChargeStateRead()
            If ret <> 0 Then
                logString = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), m_Address)
                Err.Raise(vbObjectError + 513, , logString)
            End If

            If _
               Me.ChargeState.State = Cradle.EnumChargeState.Off Or _
               Me.ChargeState.State = Cradle.EnumChargeState.Charge Or _
               Me.ChargeState.State = Cradle.EnumChargeState.ChargeOk _
            Then
                ' Sec reaching 0 in the Off, Charge or ChargeOk state ends the charge. The cradle
                ' is told to stop, Message114 is logged, and the device goes back to Standby.
                If Me.ChargeState.Sec = 0 Then
                    ret = ChargeStop()
                    If ret <> 0 Then
                        logString = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), m_Address)
                        Err.Raise(vbObjectError + 513, , logString)
                    End If
                    logString = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message114"), Trim(oldDev.SerialNo))
                    g_MainForm.WriteLogList(1, logString)
                    oldDev.Status = BaseDevice.EnumStatus.Standby
                    g_MainForm.RefreshDeviceList()
                ElseIf Me.ChargeState.State = Cradle.EnumChargeState.Charge Then
                    If Me.ChargeState.LastState <> Cradle.EnumChargeState.Charge Then
                        If oldDev.intTmp = 1 Then
                            logString = g_ClsStringHandler.FormatMessage( _
                                    g_ClsAppMessage.GetMessage("Message115"), Trim(oldDev.SerialNo))
                            g_MainForm.WriteLogList(1, logString)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Run after a device is loaded. Lets the main form check bump and calibration dates, moves
    ''' Load to Standby, and arms the auto power-off deadline. It then lights the orange LEDs for
    ''' the tests still open.
    ''' </summary>
    Friend Sub AutoCheck(ByVal oldDev As BaseDevice)
        Dim logString As String
        Dim ret As Integer
        g_MainForm.CheckBumpAndCalibrationDate(oldDev)
        If oldDev.Status = BaseDevice.EnumStatus.Load Then
            oldDev.Status = BaseDevice.EnumStatus.Standby
        End If

        ' Deadline is now plus WaitingTimeForAutoPowerOff seconds. AutoPowerOff compares against
        ' it later, so with a setting of 300 the device becomes eligible five minutes after this
        ' call.
        oldDev.AutoPowerOffTime = Now().AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)
        oldDev.IsAutoPowerOff = True

        ' Standby lights both CAL and BUMP. BumpStandby lights only CAL, and CalibrationStandby
        ' lights only BUMP. Any other status leaves the LEDs alone. Each failed LED write raises
        ' Message573 with the cradle serial number.
        If oldDev.Status = BaseDevice.EnumStatus.Standby Then
            ''Cal check sucess
            ret = CradleLEDWrite(EnumLED.ORANGE, EnumLEDPosition.CAL)
            If ret <> 0 Then
                logString = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Me.SerialNumber.Read)
                Err.Raise(vbObjectError + 513, , logString)
            End If
            ret = CradleLEDWrite(EnumLED.ORANGE, EnumLEDPosition.BUMP)
            If ret <> 0 Then
                logString = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Me.SerialNumber.Read)
                Err.Raise(vbObjectError + 513, , logString)
            End If
        ElseIf oldDev.Status = BaseDevice.EnumStatus.BumpStandby Then
            ret = CradleLEDWrite(EnumLED.ORANGE, EnumLEDPosition.CAL)
            If ret <> 0 Then
                logString = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Me.SerialNumber.Read)
                Err.Raise(vbObjectError + 513, , logString)
            End If
        ElseIf oldDev.Status = BaseDevice.EnumStatus.CalibrationStandby Then
            ret = CradleLEDWrite(EnumLED.ORANGE, EnumLEDPosition.BUMP)
            If ret <> 0 Then
                logString = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Me.SerialNumber.Read)
                Err.Raise(vbObjectError + 513, , logString)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Powers off an idle device once its deadline from AutoCheck has passed. A setting of 0 or
    ''' less turns the feature off entirely. Each branch writes a debug line, so the log shows why a
    ''' device was or was not powered off.
    ''' </summary>
    Friend Sub AutoPowerOff(ByVal oldDev As BaseDevice)
        Dim logString As String
        If g_Setting.WaitingTimeForAutoPowerOff > 0 Then
            If oldDev.IsAutoPowerOff AndAlso Date.Compare(oldDev.AutoPowerOffTime, Now()) <= 0 Then
                ' Eligible statuses are Standby and every success, fail or error result of bump,
                ' alarm check and calibration. Devices in any other state only log "Wait PowerOff"
                ' and are retried on a later call.
                If oldDev.Status = BaseDevice.EnumStatus.Standby Or _
                   oldDev.Status = BaseDevice.EnumStatus.BumpSuccess Or _
                   oldDev.Status = BaseDevice.EnumStatus.BumpFail Or _
                   oldDev.Status = BaseDevice.EnumStatus.BumpError Or _
                   oldDev.Status = BaseDevice.EnumStatus.AlarmCheckSuccess Or _
                   oldDev.Status = BaseDevice.EnumStatus.AlarmCheckFail Or _
                   oldDev.Status = BaseDevice.EnumStatus.AlarmCheckError Or _
                   oldDev.Status = BaseDevice.EnumStatus.CalibrationSuccess Or _
                   oldDev.Status = BaseDevice.EnumStatus.CalibrationFail Or _
                   oldDev.Status = BaseDevice.EnumStatus.CalibrationError Then

                    g_MainForm.WriteLogList(2, "GO PowerOff : " & oldDev.SerialNo) 'Debug add
                    ' On success the device is removed from g_Cradles by ID and the list is
                    ' refreshed. A failed power-off raises Message573 and the device stays
                    ' registered.
                    Dim ret As Integer = oldDev.PowerOffWrite()
                    If ret <> 0 Then
                        logString = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Me.m_Address)
                        Err.Raise(vbObjectError + 513, , logString)
                    Else
                        logString = g_ClsStringHandler.FormatMessage( _
                                g_ClsAppMessage.GetMessage("Message569"), Trim(oldDev.SerialNo))
                        g_MainForm.WriteLogList(1, logString)
                        g_Cradles.RemoveDeviceByID(oldDev.ID)
                        ' oldDev is passed ByVal, so this clears only the local reference, not the
                        ' caller's variable or the cradle's Device.
                        oldDev = Nothing
                        g_MainForm.RefreshDeviceList()
                    End If
                Else
                    g_MainForm.WriteLogList(2, "Wait PowerOff : " & oldDev.SerialNo) 'Debug add
                End If
            Else
                g_MainForm.WriteLogList(2, "until PowerOff : " & oldDev.SerialNo) 'Debug add
            End If
        End If
    End Sub

    ''' <summary>
    ''' Detaches the docked device and reports its removal. Device must still be set on entry. The
    ''' model is read before Device is cleared because CheckDeviceWin needs it afterwards.
    ''' </summary>
    Friend Sub Delete_object(ByVal oldSerialNo As String)
        Dim logString As String
        Dim wkModel As String = Me.Device.Model

        Me.Device = Nothing
        g_MainForm.CheckDeviceWin(oldSerialNo, wkModel)
        logString = g_ClsStringHandler.FormatMessage( _
            g_ClsAppMessage.GetMessage("Message069"), Trim(oldSerialNo), Me.m_CommPort)
        g_MainForm.WriteLogList(1, logString)
    End Sub

    ''' <summary>
    ''' Reads the ROM number, SUM value, manufacture number and serial number in that order, then
    ''' maps the serial number to a display address. Most command failures only prepare a message;
    ''' ManufactureNumberRead returning -9 is the one that raises. The value returned is ret from
    ''' the last step reached, normally the SerialNumberRead result, and exceptions are logged
    ''' rather than thrown.
    ''' </summary>
    Friend Function ReadCradle() As Integer
        Dim logString As String = ""
        Dim ret As Integer

        Try
            'Romナンバーを読み出して、crdレコードが無い時は追加
            ret = RomNumberRead()
            If ret <> 0 Then
                logString = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Me.Address)
            End If

            'SUM値を読み出し
            ret = SUMValueRead()
            If ret <> 0 Then
                logString = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Me.Address)
            End If

            'Cradleマニュファクチャーモードよりメーカー番号を読み出し

            'Acknowledge,Error,status等よりcradleの状況を読み出し
            ret = ManufactureNumberRead()
            If ret <> 0 Then
                logString = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Me.Address)
                'ポーリング中"EEPROM RESET状態でした
                If ret = -9 Then
                    Err.Raise(vbObjectError + 513, , logString)
                End If
            End If

            'Cradleシリアルナンバーを読み出し
            ret = SerialNumberRead()
            If ret <> 0 Then
                logString = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), Me.Address)
            End If

            '(ROM Number/ Cradle serno) -> Cradle ID
            Dim cn As OleDbCon = Nothing
            Dim cmd As String = ""
            Dim obj As Object
            Try
                cn = New OleDbCon(g_SysDataLocation, "<db-password>", 1000, 10)
                cmd = "SELECT"
                cmd += " DISPLAY_ORDER"
                cmd += " FROM M_CRADLE"
                cmd += " WHERE"
                cmd += " CRADLE_SNO = " & _
                       cn.Val2SqlStr(Me.m_SerialNumber.Read)
                ' A known serial number reuses its stored DISPLAY_ORDER as the address, so a
                ' cradle keeps the same place across runs.
                obj = cn.SelectSqlScalar(cmd)
                If Not obj Is DBNull.Value And obj <> Nothing Then
                    Me.m_Address = obj
                Else
                    ' Unknown serial number: the new address is the highest DISPLAY_ORDER plus
                    ' one. Example: a maximum of 3 inserts 4 and sets the address to 4. An empty
                    ' table returns DBNull, treated as 0, so the first cradle gets 1.
                    cmd = "SELECT"
                    cmd += " MAX(DISPLAY_ORDER)"
                    cmd += " FROM M_CRADLE"
                    obj = cn.SelectSqlScalar(cmd)
                    If obj Is DBNull.Value Then
                        obj = 0
                    End If
                    cmd = "INSERT INTO M_CRADLE ("
                    cmd += " DISPLAY_ORDER,"
                    cmd += " CRADLE_SNO"
                    cmd += " )"
                    cmd += " VALUES ("
                    cmd += cn.Val2SqlStr(CShort(obj) + 1) & ","
                    cmd += cn.Val2SqlStr(Me.m_SerialNumber.Read)
                    cmd += " );"
                    Me.m_Address = CShort(obj) + 1
                    cn.ExecuteSql(cmd)
                End If
            Finally
                If Not cn Is Nothing Then
                    cn.Disconnect()
                End If
            End Try

        Catch ex As UnauthorizedAccessException
            g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, "Catch UnauthorizedAccessException")
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
        End Try

        Return ret
    End Function

#Region "Commands"
    ''' <summary>
    ''' Command interface for subclasses. Each function returns 0 on success, and the shown callers
    ''' treat any other value as failure. Read functions are expected to leave their result in the
    ''' matching protected field; for example, BatteryCheck reads ChargeState right after
    ''' ChargeStateRead.
    ''' </summary>
    Public MustOverride Function ElectromagneticValveControlRead() As Integer
    Public MustOverride Function ElectromagneticValveControlWrite(ByVal valveOpenFlag As Integer) As Integer
    Public MustOverride Function DeviceConnectionConfirmRead() As Integer
    Public MustOverride Function CradleLEDRead(ByVal position As EnumLEDPosition) As Integer
    Public MustOverride Function CradleLEDWrite(ByVal Led As EnumLED, ByVal position As EnumLEDPosition) As Integer
    Public MustOverride Function BalvePompCradleRead() As Integer
    Public MustOverride Function BalvePompCradleWrite(ByVal value As Integer) As Integer
    Public MustOverride Function SerialNumberRead() As Integer
    Public MustOverride Function SerialNumberWrite(ByVal sno As String) As Integer
    Public MustOverride Function ManufactureNumberRead() As Integer
    Public MustOverride Function ManufactureNumberWrite(ByVal sno As String) As Integer
    Public MustOverride Function RomNumberRead() As Integer
    Public MustOverride Function SUMValueRead() As Integer
    ''' <summary>
    ''' Friend, with a default data argument of "01" when called without one.
    ''' </summary>
    Friend MustOverride Function RefreshDisplay(Optional ByVal dat As String = "01") As Integer
    Friend MustOverride Function InstrumentDisplayRead() As Integer
    Public MustOverride Function ADValueRead() As Integer
    Public MustOverride Function ChargeStateRead() As Integer
    Public MustOverride Function ChargeStart() As Integer
    Public MustOverride Function ChargeStop() As Integer
    Public MustOverride Function PhotoSensorCountRead() As Integer

    'Alarm check時のしきい値
    Public Property AlarmCheckThreshold As StructureCommandResponse29
        Get
            Return Me.m_AlarmCheckThreshold
        End Get
        Set(value As StructureCommandResponse29)
            Me.m_AlarmCheckThreshold = value
        End Set
    End Property

    ''' <summary>
    ''' Exposes m_FlowVolumeThreshold, which is separate from m_FlowVolume below despite the similar
    ''' names.
    ''' </summary>
    Public ReadOnly Property FlowValueThreshold() As StructureCommandResponse21
        Get
            Return m_FlowVolumeThreshold
        End Get
    End Property
    Public MustOverride Function FlowValueThresholdRead() As Integer
    Public MustOverride Function FlowValueThresholdWrite(ByVal data As Integer) As Integer
    Public ReadOnly Property FlowVolume() As StructureCommandResponse21
        Get
            Return m_FlowVolume
        End Get
    End Property
    Public MustOverride Function FlowVolumeRead() As Integer
    Public ReadOnly Property TemperHumid As StructureCommandResponse53
        Get
            Return Me.m_TemperHumid
        End Get
    End Property
    Friend MustOverride Function TemperHumidRead() As Integer
#End Region

#End Region

    Protected Shared m_CradlesCreated As Integer = 0
    ''' <summary>
    ''' Appends one timestamped line, as "HH:mm:ss.ff | text", to a per-port daily command log, and
    ''' does nothing in RELEASE log mode. Any failure, such as a missing log folder, is swallowed so
    ''' logging never breaks a command.
    ''' </summary>
    Friend Sub debugCommanIn(ByVal cmdStr As String)
        Try
            If g_AppLog.Mode = AppLog.EnumLogMode.RELEASE Then
                Exit Sub
            End If
            ' Format "s" gives yyyy-MM-ddTHH:mm:ss. The first 10 characters with dashes removed
            ' give an eight-digit yyyyMMdd date. For port COM3 the file is log\SDM-PC3COM3Command
            ' followed by that date and ".log", so each port gets a new file each day.
            Dim logFilePath As String = StartupDirectory & "\log\SDM-PC3" & IO.Path.GetFileName(Me.PortName) & "Command" & _
                Format(Now(), "s").Substring(0, 10).Replace("-", "") & ".log"

            Dim fsForm As New IO.FileStream(logFilePath, IO.FileMode.Append)
            Dim appLogStream As New IO.StreamWriter(fsForm, Text.Encoding.Default)
            appLogStream.WriteLine(Format(Now(), "HH:mm:ss.ff") + " | " + cmdStr)

            appLogStream.Close()
            appLogStream = Nothing
            fsForm = Nothing
        Catch ex As Exception
        End Try
    End Sub

End Class
