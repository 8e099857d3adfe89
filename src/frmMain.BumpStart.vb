' Runs bump tests on gas detectors sitting in cradles, started either by hand from the device list
' or from an automatic trigger. ManualBump runs on the UI thread. It checks the selection, moves
' the devices it can act on to BumpStandby, stops polling and shows the gas-selection dialog. It
' then records the chosen devices and hands them to a background thread. ExecuteManualBump and
' ExecuteAutoBump both end in StartBumpProcess, which holds m_LockBGProcess for the whole test and
' restores polling and automatic processing when it finishes. The parallel lists
' m_selectedDeviceIDAry and m_selectedModelAry are shared state, and entry i of one always pairs
' with entry i of the other.
Imports System.Threading
Imports System.Management
Imports Dt = DockingE2.General.Lib.DateTimeLib
Imports Frm = DockingE2.General.Lib.FormLib
Imports Str = DockingE2.General.Lib.StringLib
Imports Num = DockingE2.General.Lib.NumericLib
Imports Sys = DockingE2.General.Lib.SystemLib
Imports Fio = DockingE2.General.Lib.FileIOLib
Imports GasDevice = DockingE2.BaseDevice
Imports GasCradle = DockingE2.BaseCradle
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each check below exits before any device status changes, so a rejected request leaves every
    ''' device as it was.
    ''' </summary>
    Private Sub ManualBump()
        Dim dev As BaseDevice
        Dim no As String = ""
        Dim Msg As String
        Dim MsgRet As DialogResult
        Dim comma As String = ""

        If lvwDevice.SelectedItems.Count = 0 Then
            Msg = g_ClsAppMessage.GetMessage("Message044")
            MessageBox.Show(Msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' For 04 and GW3 models, fresh AD values are read from the cradle and its CoverLever is
        ' checked. Each cradle whose fourth character is not "1" adds its address to a
        ' comma-joined list, for example "2,5".
        For Each a In lvwDevice.SelectedItems
            dev = g_Cradles.DeviceBySerialNo(a.SubItems(chdSerialNo.Index).Text, a.SubItems(chdModel.Index).Text)
            If dev IsNot Nothing Then
                If is04(dev.Model) Or isGW3(dev.Model) Then
                    With CType(dev.Cradle, SDMBASE)
                        .ADValueRead()
                        If .CoverLever.Substring(3, 1) <> "1" Then
                            no = no & comma & dev.Cradle.Address
                            comma = ","
                        End If
                    End With
                End If
            End If
        Next
        ' A non-empty list means at least one such cradle failed the check, and the whole request
        ' is refused.
        If no <> "" Then
            Msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message672"), no, "", "")
            MessageBox.Show(Msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        ' Every docked device is checked here, not only the selected ones, so one busy device
        ' anywhere blocks a manual bump.
        For Each cra As GasCradle In g_Cradles
            dev = cra.Device
            If dev IsNot Nothing Then
                If canNewAction(dev) = False Then
                    Msg = g_ClsAppMessage.GetMessage("Message052")
                    MessageBox.Show(Msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
            End If
        Next

        Dim i As Integer = 0
        Dim chkB As Boolean = False
        ' Devices that pass canAction keep their previous status in intTmp and become BumpStandby.
        ' The others are deselected, so the copy into the selected lists further down only picks
        ' up devices that will be tested.
        For Each a In lvwDevice.SelectedItems
            dev = g_Cradles.DeviceBySerialNo(a.SubItems(chdSerialNo.Index).Text, a.SubItems(chdModel.Index).Text)
            If dev IsNot Nothing Then
                If canAction(dev) Then
                    m_EnableAutoProcess = False
                    dev.intTmp = dev.Status
                    dev.Status = GasDevice.EnumStatus.BumpStandby
                    chkB = True
                Else
                    a.Selected = False
                End If
            End If
        Next
        ' chkB stays False when no selected device could be switched to BumpStandby.
        If chkB = False Then
            Msg = g_ClsAppMessage.GetMessage("Message076")
            MessageBox.Show(Msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        ' Automatic processing, the communication check and per-cradle polling are all switched
        ' off before the dialog opens. This stops background work from touching the cradles while
        ' the gas is being chosen.
        Try
            m_EnableAutoProcess = False
            EnableComCheck = False
            For Each cra As GasCradle In g_Cradles
                cra.EnablePolling = False
            Next

            Dim dlg As New frmSelectLZ
            MsgRet = dlg.ShowDialog
            dlg.Dispose()
            ' Cancel raises an error so it follows the same Catch path as a real failure, which
            ' restores the standby devices and exits.
            If MsgRet = Windows.Forms.DialogResult.Cancel Then
                Msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message571"), g_ClsAppMessage.GetMessage("String064"), "", "")
                Err.Raise(vbObjectError Or &H201, , Msg)
            End If

        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            RestoreSelectedStandby(GasDevice.EnumStatus.BumpStandby)
            Exit Sub
        End Try

        PollingEnable(False)

        ' The purge dialog only appears when g_SHisDryGasZero is not -1 and the last gas text
        ' contains both "CH4" and "vol%". Abort undoes the standby marks and turns polling back
        ' on.
        If g_SHisDryGasZero <> -1 AndAlso InStr(g_Setting.LastGas, "CH4") > 0 AndAlso InStr(g_Setting.LastGas, "vol%") > 0 Then
            MsgRet = frmGas2Purge.ShowDialog()
            If MsgRet = Windows.Forms.DialogResult.Abort Then
                RestoreSelectedStandby(GasDevice.EnumStatus.BumpStandby)
                PollingEnable(True)
                Exit Sub
            End If
        End If


        ' Both lists are rebuilt together from the current selection, which keeps serial number
        ' and model at the same index for the lookups made on the worker thread.
        m_selectedDeviceIDAry.Clear()
        m_selectedModelAry.Clear()
        For i = 0 To lvwDevice.SelectedIndices.Count - 1
            m_selectedDeviceIDAry.Add(lvwDevice.SelectedItems.Item(i).SubItems(chdSerialNo.Index).Text)
            m_selectedModelAry.Add(lvwDevice.SelectedItems.Item(i).SubItems(chdModel.Index).Text)
        Next
        ' Both operands of And are always evaluated. A positive interval together with alternate
        ' mode takes the ExecuteAlternately path, and every other combination takes
        ' ExecuteManualBump.
        If g_LoadTestInterval > 0 And g_LoadTestAlternately Then
            m_CommandThread = New Thread(AddressOf ExecuteAlternately)
            m_CommandThread.Name = "ExecuteAlternatelyFromBump"
            ' Background threads do not keep the process alive when the application exits.
            m_CommandThread.IsBackground = True
            m_CommandThread.Start()
        Else
            m_CommandThread = New Thread(AddressOf ExecuteManualBump)
            m_CommandThread.Name = "ExecuteManualBump"
            m_CommandThread.IsBackground = True
            m_CommandThread.Start()
        End If
    End Sub


    ''' <summary>
    ''' nextExecuteTime starts at Now, so the first run starts at once. Later runs repeat every
    ''' g_LoadTestInterval seconds until the thread is aborted.
    ''' </summary>
    Private Sub ExecuteManualBump()
        Dim nextExecuteTime As DateTime = Now
        Dim isDue As Boolean = True
        Try
            Do
                If Now >= nextExecuteTime Then
                    isDue = True
                    StartBumpProcess(g_Setting.CalibrationAfterTestFailure, False)
                    ' The next due time is measured from the end of a run. With an interval of 300
                    ' and a run that ends at 10:00:00, the next run starts between 10:05:00 and
                    ' 10:05:01, because of the one-second sleep.
                    nextExecuteTime = Now.AddSeconds(g_LoadTestInterval)
                End If
                ' A negative interval means a single run. The thread leaves before the reset
                ' below, so device statuses stay as the run left them.
                If g_LoadTestInterval < 0 Then Exit Try

                ' isDue limits the reset to once per finished run rather than once per one-second
                ' tick. With an interval of 0 every tick is due, so runs follow each other with
                ' only the sleep between them.
                If isDue Then
                    isDue = False
                    ' Putting the selected devices back into BumpStandby is what makes the next
                    ' StartBumpProcess test them again.
                    For i As Integer = 1 To m_selectedDeviceIDAry.Count
                        Dim dev As BaseDevice = g_Cradles.DeviceBySerialNo(m_selectedDeviceIDAry.Item(i - 1), m_selectedModelAry.Item(i - 1))
                        If dev IsNot Nothing Then
                            dev.Status = GasDevice.EnumStatus.BumpStandby
                        End If
                    Next
                    ' The last run cleared Application on the cylinders it finished; the next run needs them again.
                    For Each row As DataRow In dtbSolenoidAndGas.Rows
                        row("Application") = 1
                    Next
                    RefreshDeviceListStatus()
                End If

                Thread.Sleep(1000)
            Loop
        Catch ex As ThreadAbortException
        Catch ex As Exception
            ' The worker thread shows errors itself through a message box. A thread abort is
            ' caught above and ends the loop without a message.
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Dim msg As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the manual path, the device list is taken from every cradle whose device is already
    ''' in BumpStandby, and a single run is made. Errors go to the on-screen log list rather than a
    ''' dialog.
    ''' </summary>
    Private Sub ExecuteAutoBump()
        Try

            m_selectedDeviceIDAry.Clear()
            m_selectedModelAry.Clear()

            For Each cra As GasCradle In g_Cradles
                Dim dev As BaseDevice = cra.Device
                If dev IsNot Nothing Then
                    If dev.Status = GasDevice.EnumStatus.BumpStandby Then
                        m_selectedDeviceIDAry.Add(dev.SerialNo)
                        m_selectedModelAry.Add(dev.Model)
                    End If
                End If
            Next

            StartBumpProcess(g_Setting.CalibrationAfterTestFailure, True)
        Catch ex As ThreadAbortException
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Dim msg As String = g_ClsAppMessage.GetMessage("Message000")
            WriteLogList(1, msg)
        End Try
    End Sub

    ''' <summary>
    ''' The SyncLock on m_LockBGProcess keeps this run from overlapping other background processes
    ''' that use the same lock.
    ''' </summary>
    Private Sub StartBumpProcess(ByVal IsCalibration As Boolean, ByVal isAuto As Boolean)
        SyncLock m_LockBGProcess
            Dim AutoPowerOFFTime As DateTime
            Dim Ret As Integer
            Try
                m_EnableAutoProcess = False
                EnableComCheck = False
                For Each cra As GasCradle In g_Cradles
                    cra.EnablePolling = False
                Next
                Status = EnumStatus.BUMP
                ' Invoke marshals the UI update to the form's thread and blocks until it has run,
                ' because this method is called from worker threads.
                Me.Invoke(New DelegateShort(AddressOf BackProcess_ui), CShort(1))
                StatusButtonText(2)

                Ret = ExecuteBump(IsCalibration, isAuto, AutoPowerOFFTime)
                ' Any non-zero result takes the failure branch. There, devices still in Bump
                ' become BumpError and every docked device gets the general auto power-off delay.
                If Ret Then
                    For Each cra As GasCradle In g_Cradles
                        Dim dev As BaseDevice = cra.Device
                        If dev IsNot Nothing Then
                            If dev.Status = GasDevice.EnumStatus.Bump Then dev.Status = GasDevice.EnumStatus.BumpError
                            dev.AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)
                        End If
                    Next
                Else
                    ' A zero success delay leaves power-off times untouched. Otherwise the delay
                    ' is set only on devices marked Did that ended in BumpSuccess or whose last
                    ' status is CalibrationSuccess, and only when no alarm check follows.
                    If g_Setting.WaitingTimeForAutoPowerOffAfterSuccess <> 0 Then
                        For Each cra As GasCradle In g_Cradles
                            Dim dev As BaseDevice = cra.Device
                            If dev IsNot Nothing Then
                                If dev.Did And (dev.Status = GasDevice.EnumStatus.BumpSuccess Or dev.LastStatus = GasDevice.EnumStatus.CalibrationSuccess) Then
                                    If g_Setting.AlarmCheckAfterBump = False Then
                                        dev.AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOffAfterSuccess)
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If

                StatusButtonText(0)

                ' Cradles whose device finished with success, fail or error are read once more
                ' after the test.
                For Each cra As GasCradle In g_Cradles
                    Dim dev As BaseDevice = cra.Device
                    If dev IsNot Nothing Then
                        If dev.Status = GasDevice.EnumStatus.BumpSuccess Or dev.Status = GasDevice.EnumStatus.BumpFail Or dev.Status = GasDevice.EnumStatus.BumpError Then
                            CType(cra, SDMBASE).ReadCradle3()
                        End If
                    End If
                Next

                ' The alarm check reuses the same device lists and runs while the lock is still
                ' held. The bump result stays in intTmp while the status shows AlarmCheckStandby.
                If g_Setting.AlarmCheckAfterBump Then
                    For i As Integer = 1 To m_selectedDeviceIDAry.Count
                        Dim dev As BaseDevice = g_Cradles.DeviceBySerialNo(m_selectedDeviceIDAry.Item(i - 1), m_selectedModelAry.Item(i - 1))
                        If dev IsNot Nothing Then
                            dev.intTmp = dev.Status
                            dev.Status = GasDevice.EnumStatus.AlarmCheckStandby
                        End If
                    Next
                    StartAlarmCheckProcess(AutoPowerOFFTime)
                    RefreshDeviceListStatus()
                End If
            Catch ex As ThreadAbortException
                ' After this block and the Finally have run, the runtime raises the abort again,
                ' so the thread still ends.
                Ret = -2
            Catch ex As Exception
                g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                Dim msg As String = g_ClsAppMessage.GetMessage("Message000")
                WriteLogList(1, msg)
            Finally
                ' The Finally always runs and undoes the disabling done both here and in
                ' ManualBump: standby state, UI, automatic processing, the communication check and
                ' polling on every cradle.
                Status = EnumStatus.STANDBY
                Me.Invoke(New DelegateShort(AddressOf BackProcess_ui), CShort(0))
                m_EnableAutoProcess = True
                EnableComCheck = True
                For Each cra As GasCradle In g_Cradles
                    cra.EnablePolling = True
                Next
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' The result is True only when BumpFunc.Read returns exactly 1. Any other value, including 0
    ''' or 2, gives False.
    ''' </summary>
    Private Function UseBumpFunc(ByVal dev As BaseDevice) As Boolean
        UseBumpFunc = IIf(dev.BumpFunc.Read = 1, True, False)
    End Function

    ''' <summary>
    ''' The result is airOpen unchanged. For example, airOpen 30 returns 30 whatever the other two
    ''' arguments are.
    ''' </summary>
    Private Function AirTime(ByVal CallF As Boolean, ByVal airOpen As Integer, ByVal gasF As Integer) As Integer
        AirTime = airOpen
    End Function

End Class
