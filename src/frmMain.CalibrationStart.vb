' Starts gas calibration for devices in the main form's device list and runs it on a background
' thread. ManualCalibration checks the selection, saves each accepted device's status in intTmp
' and sets it to CalibrationStandby. It then pauses automatic processing, comm checks and cradle
' polling, shows the LZ selection and optional purge dialogs, fills the paired serial/model lists
' and starts a worker thread. ExecuteManualCalibration and ExecuteAutoCalibration both end in
' StartCalibrationProcess, which holds m_LockBGProcess, runs ExecuteCalibration and settles device
' statuses. Its Finally block turns polling and comm checks back on. RestoreSelectedStandby undoes
' a start that is cancelled before the worker thread exists.
Option Strict Off
Option Explicit On
Imports System.Threading
Imports DockingE2.DI.GasCalibration
Imports DockingE2.General
Imports DockingE2.SystemService
Imports DockingE2.MethodLeakage

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ' Implement manual calibration.
    Private Sub ManualCalibration()
        ' msg first collects cradle addresses whose cover check fails. strS is the separator:
        ' empty before the first address and "," after it, so two addresses join as "A,B".
        Dim msg As String = "", strS As String = ""

        ' With nothing selected the routine stops before any device state is touched.
        If lvwDevice.SelectedItems.Count = 0 Then
            msg = g_ClsAppMessage.GetMessage("Message044")

            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Hand)
            Exit Sub
        End If

        ' Allow user be possible to perform calibration for other devices when some GW3 battery is drained.
        ' Dial up display is canceled prior to be checked cover status.
        Dim device As BaseDevice
        Dim Cradle As SDMBASE
        Dim objCradle As BaseCradle

        For Each objItem In lvwDevice.SelectedItems
            ' A device is found by the serial number and model shown in the row's columns; rows
            ' with no matching cradle device are skipped.
            device = g_Cradles.DeviceBySerialNo(CStr(objItem.SubItems.Item(chdSerialNo.Index).Text), CStr(objItem.SubItems.Item(chdModel.Index).Text))
            If Not device Is Nothing Then

                If is04(device.Model) Or isGW3(device.Model) Then

                    Cradle = device.Cradle

                    ' The AD values are read first so that CoverLever is current. Only the fourth
                    ' character (index 3) is checked: "0001" passes, while "0000" adds this
                    ' cradle's address to msg.
                    Call Cradle.ADValueRead()

                    ' (Cove) GW3-0324/04
                    ' GW3-0425-3
                    If Cradle.CoverLever.Substring(3, 1) <> "1" Then
                        msg = msg & strS & device.Cradle.Address
                        strS = ","
                    End If

                End If

            End If
        Next

        ' One failing cover blocks the whole manual run; Message672 is formatted with the joined
        ' address list.
        If msg <> "" Then

            msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message672"), msg, "", "")

            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Hand)

            Exit Sub

        End If

        ' This pass covers every cradle, not only selected ones, so any device that cannot take a
        ' new action stops a manual start.
        For Each objCradle In g_Cradles
            device = objCradle.Device
            If Not device Is Nothing Then
                If Not canNewAction(device) Then
                    msg = g_ClsAppMessage.GetMessage("Message052")
                    MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Hand)
                    Exit Sub
                Else

                    If is04(device.Model) Then

                        Cradle = device.Cradle

                        Call Cradle.ADValueRead()

                        ' (Cove) GW3-0324/04
                        ' GW3-0425-3
                        If Cradle.CoverLever.Substring(3, 1) <> "1" Then
                            msg = msg & strS & device.Cradle.Address
                            strS = ","
                        End If

                    End If

                End If

            End If
        Next

        Dim checkSuccess As Boolean
        Dim failCount As Integer
        Dim manualProcess As Boolean

        checkSuccess = False
        failCount = 0
        manualProcess = False

        ' Devices that pass canAction keep their current status in intTmp so it can be put back
        ' later. Devices that fail are deselected, so the later list fill and
        ' RestoreSelectedStandby see only accepted devices.
        For Each objItem In lvwDevice.SelectedItems
            device = g_Cradles.DeviceBySerialNo(CStr(objItem.SubItems.Item(chdSerialNo.Index).Text), CStr(objItem.SubItems.Item(chdModel.Index).Text))
            If Not device Is Nothing Then
                If canAction(device) Then
                    ' Automatic processing is switched off as soon as one device is accepted.
                    m_EnableAutoProcess = False

                    device.intTmp = device.Status
                    device.Status = BaseDevice.EnumStatus.CalibrationStandby
                    manualProcess = True
                Else
                    objItem.Selected = False
                End If
            End If
        Next

        ' No selected device could act, so nothing was put on standby and there is nothing to
        ' restore.
        If Not manualProcess Then
            msg = g_ClsAppMessage.GetMessage("Message076")
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Hand)
            Exit Sub
        End If

        ' Disable all sending comm check command before CalFlow 6.2.7
        Try
            ' Comm checks and polling are stopped before the dialog. A Cancel result is turned
            ' into a raised error so that cancel and any other exception share the same Catch
            ' path, which restores the standby devices and re-enables everything.
            m_EnableAutoProcess = False
            EnableComCheck = False

            For Each objCradle In g_Cradles
                objCradle.EnablePolling = False
            Next

            Dim frmSelectLZ As New frmSelectLZ
            Dim intReturn As System.Windows.Forms.DialogResult
            intReturn = frmSelectLZ.ShowDialog

            If intReturn = Windows.Forms.DialogResult.Cancel Then
                msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message571"), g_ClsAppMessage.GetMessage("String063"), "", "")
                Err.Raise(vbObjectError + 513, , msg)
            End If
        Catch ex As Exception
            RestoreSelectedStandby(BaseDevice.EnumStatus.CalibrationStandby)
            Exit Sub
        End Try

        Call PollingEnable(False)

        ' Add message for starting at manual calibration
        Dim g_blnGascalibrate
        ' CH4 purge is needed only when g_SHisDryGasZero is not -1 and the last gas text contains
        ' both "CH4" and "vol%"; a gas named only "CH4" does not qualify.
        g_blnGascalibrate = (g_SHisDryGasZero <> -1) AndAlso InStr(g_Setting.LastGas, "CH4") > 0 AndAlso InStr(g_Setting.LastGas, "vol%") > 0

        If g_blnGascalibrate Then

            Dim objIntReturn As System.Windows.Forms.DialogResult

            ' Notice user to connect CH4 tube upon initial menu is selected
            objIntReturn = frmGas2Purge.ShowDialog

            ' Aborting the purge notice reverses the standby states and turns polling back on
            ' through PollingEnable(True).
            If objIntReturn = Windows.Forms.DialogResult.Abort Then
                RestoreSelectedStandby(BaseDevice.EnumStatus.CalibrationStandby)
                Call PollingEnable(True)
                Exit Sub

            End If

        End If

        ' Both lists are cleared and refilled in the same order, so index i in each refers to the
        ' same device. Later loops read them as pairs.
        m_selectedDeviceIDAry.Clear()
        m_selectedModelAry.Clear()

        For intIndex = 0 To lvwDevice.SelectedIndices.Count - 1
            m_selectedDeviceIDAry.Add(lvwDevice.SelectedItems.Item(intIndex).SubItems(chdSerialNo.Index).Text)
            m_selectedModelAry.Add(CStr(lvwDevice.SelectedItems.Item(intIndex).SubItems.Item(chdModel.Index).Text))
        Next

        ' The alternating load test runs only when the interval is positive and the alternate flag
        ' is set. Either worker is a background thread, so it does not keep the process alive when
        ' the form closes.
        If g_LoadTestInterval > 0 And g_LoadTestAlternately Then
            m_CommandThread = New Thread(AddressOf ExecuteAlternately)
            m_CommandThread.Name = "ExecuteAlternatelyFromCal"
            m_CommandThread.IsBackground = True
            m_CommandThread.Start()
        Else
            m_CommandThread = New Thread(AddressOf ExecuteManualCalibration)
            m_CommandThread.Name = "ExecuteManualCalibration"
            m_CommandThread.IsBackground = True
            m_CommandThread.Start()
        End If
    End Sub

    ''' <summary>
    ''' Calibrates at once, because startNow equals Now on the first pass, then schedules the next
    ''' run g_LoadTestInterval seconds later and polls every second. With 600 the next run starts
    ''' about ten minutes later. A negative interval exits after one run, while an interval of 0
    ''' re-runs roughly every second. Only the negative interval or an exception ends the loop.
    ''' </summary>
    Private Sub ExecuteManualCalibration()
        Dim startNow As DateTime = Now
        Dim doCal = True
        Dim msg As String
        Try
            While True
                If Now >= startNow Then
                    doCal = True
                    StartCalibrationProcess()
                    startNow = Now.AddSeconds(g_LoadTestInterval)
                End If

                If g_LoadTestInterval < 0 Then Exit While

                ' After each run the selected devices are put back to CalibrationStandby and the
                ' list is refreshed, ready for the next scheduled run.
                If doCal Then
                    doCal = False

                    Dim device As BaseDevice
                    ' Display processing at CalFlow screen
                    For i = 1 To m_selectedDeviceIDAry.Count
                        device = g_Cradles.DeviceBySerialNo(m_selectedDeviceIDAry.Item(i - 1), m_selectedModelAry.Item(i - 1))
                        If Not device Is Nothing Then
                            device.Status = BaseDevice.EnumStatus.CalibrationStandby
                        End If
                    Next

                    RefreshDeviceListStatus()

                End If

                Thread.Sleep(1000)
            End While
        Catch ex2 As System.Threading.ThreadAbortException
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            msg = g_ClsAppMessage.GetMessage("Message000")
            WriteLogList(1, msg)
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Hand)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Builds the serial/model lists from every cradle whose device is already in
    ''' CalibrationStandby, not from the list view, and runs one calibration. Errors are logged but
    ''' no message box is shown.
    ''' </summary>
    Private Sub ExecuteAutoCalibration()
        Dim cradle As BaseCradle
        Dim device As BaseDevice
        Dim msg As String
        Try
            m_selectedDeviceIDAry.Clear()
            m_selectedModelAry.Clear()

            For Each cradle In g_Cradles

                device = cradle.Device
                If Not device Is Nothing Then
                    If device.Status = BaseDevice.EnumStatus.CalibrationStandby Then
                        m_selectedDeviceIDAry.Add(device.SerialNo)
                        m_selectedModelAry.Add(device.Model)
                    End If
                End If
            Next
            StartCalibrationProcess()
        Catch ex2 As System.Threading.ThreadAbortException
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            msg = g_ClsAppMessage.GetMessage("Message000")
            WriteLogList(1, msg)
        End Try
    End Sub

    Private Sub StartCalibrationProcess()
        Dim readyDateTime As DateTime
        Dim result As Integer
        Dim objCradle As BaseCradle
        ' The lock serializes this calibration against any other code holding m_LockBGProcess, so
        ' a second worker waits rather than overlapping.
        SyncLock m_LockBGProcess
            Try
                EnableComCheck = False

                For Each objCradle In g_Cradles
                    objCradle.EnablePolling = False
                Next

                ' Status is set before the Invoke so that BackProcess_ui, marshalled onto the UI
                ' thread, sees a non-standby state and disables commands and menus.
                Status = EnumStatus.CALIBRATION
                Me.Invoke(New DelegateShort(AddressOf BackProcess_ui), New Object() {CShort(1)})
                StatusButtonText(1)
                'Execute Calibration Process
                result = ExecuteCalibration(readyDateTime)
                Dim cradle As BaseCradle
                Dim device As BaseDevice
                ' On a nonzero result, devices still in Calibration are marked CalibrationError.
                ' Every present device gets its auto power-off time pushed out by
                ' WaitingTimeForAutoPowerOff seconds.
                If result <> 0 Then
                    'Set Old device Status is "Calibration" failure
                    For Each cradle In g_Cradles
                        device = cradle.Device
                        If Not device Is Nothing Then
                            If device.Status = BaseDevice.EnumStatus.Calibration Then
                                device.Status = BaseDevice.EnumStatus.CalibrationError
                            End If
                            ' Improve Device's Power-On Recovery Mechanism.
                            device.AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)
                        End If

                    Next
                Else
                    ' Inspection and Calibration Flow Update
                    If g_Setting.WaitingTimeForAutoPowerOffAfterSuccess <> 0 Then

                        For Each cradle In g_Cradles
                            device = cradle.Device
                            If Not device Is Nothing Then
                                If device.Did And device.Status = BaseDevice.EnumStatus.CalibrationSuccess Then

                                    ' When AlarmCheckAfterCalibration is activated
                                    If Not g_Setting.AlarmCheckAfterCalibration Then

                                        device.AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOffAfterSuccess)

                                    End If

                                End If

                            End If

                        Next

                    End If

                End If
                StatusButtonText(0)

                For Each cradle In g_Cradles
                    device = cradle.Device

                    If Not device Is Nothing Then
                        ' Only devices that ended in success, fail or error are read back through
                        ' ReadCradle3.
                        If device.Status = BaseDevice.EnumStatus.CalibrationSuccess Or
                            device.Status = BaseDevice.EnumStatus.CalibrationFail Or
                            device.Status = BaseDevice.EnumStatus.CalibrationError Then

                            CType(cradle, SDMBASE).ReadCradle3()

                        End If

                    End If
                Next

                ' Dispatch Alarm-Check Standby
                If g_Setting.AlarmCheckAfterCalibration Then

                    ' Display processing at CalFlow screen
                    For i = 1 To m_selectedDeviceIDAry.Count
                        device = g_Cradles.DeviceBySerialNo(m_selectedDeviceIDAry.Item(i - 1), m_selectedModelAry.Item(i - 1))
                        If Not device Is Nothing Then
                            device.intTmp = device.Status
                            device.Status = BaseDevice.EnumStatus.AlarmCheckStandby
                        End If
                    Next

                    StartAlarmCheckProcess(readyDateTime)

                    RefreshDeviceListStatus()

                End If

            Catch ex2 As System.Threading.ThreadAbortException
                result = -2
            Catch ex As Exception
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
                Dim msg As String = g_ClsAppMessage.GetMessage("Message000")
                WriteLogList(1, msg)
            Finally

                ' This runs however calibration ended. UI commands and menus come back through
                ' BackProcess_ui with type 0, and comm checks and every cradle's polling are
                ' re-enabled. m_EnableAutoProcess is left as it was.
                Status = EnumStatus.STANDBY
                Me.Invoke(New DelegateShort(AddressOf BackProcess_ui), New Object() {CShort(0)})
                EnableComCheck = True

                For Each objCradle In g_Cradles
                    objCradle.EnablePolling = True
                Next
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Runs on the UI thread through Invoke. While Status is not STANDBY, type is ignored and
    ''' commands are forced to mode 1 with menus off. Otherwise type sets the command mode, the
    ''' details view is selected and the list is reloaded.
    ''' </summary>
    Private Sub BackProcess_ui(ByVal type As Short)
        If Status <> EnumStatus.STANDBY Then
            CommandEnable(1)
            EnableMenu(False)
        Else
            CommandEnable(type)
            EnableMenu(True)
            rdoDetails.Checked = True
            RefreshDeviceList()
        End If
    End Sub

    ''' <summary>
    ''' Undoes a manual job's start: each selected device still in the given standby status gets its
    ''' saved status back, and automatic processing, comm checks and every cradle's polling are on again.
    ''' </summary>
    Private Sub RestoreSelectedStandby(ByVal standby As BaseDevice.EnumStatus)
        For Each objItem As ListViewItem In lvwDevice.SelectedItems
            Dim device As BaseDevice = g_Cradles.DeviceBySerialNo(CStr(objItem.SubItems.Item(chdSerialNo.Index).Text), CStr(objItem.SubItems.Item(chdModel.Index).Text))
            If Not device Is Nothing Then
                ' Only devices still in the given standby status get their intTmp value back, so a
                ' device that has already moved to another status keeps it.
                If device.Status = standby Then
                    device.Status = device.intTmp
                End If
            End If
        Next

        RefreshDeviceListStatus()

        m_EnableAutoProcess = True
        EnableComCheck = True

        For Each objCradle As BaseCradle In g_Cradles
            objCradle.EnablePolling = True
        Next
    End Sub

End Class
