' Form-level handlers for the main window: keyboard shortcuts, the status result window, a loop
' that alternates calibration and bump runs, and checks on bump, calibration and cylinder dates.
' CheckBumpAndCalibrationDate runs first and hands off to CheckCalibrationDate only when no bump
' is due, so one device gets at most one pending process per check. Due processes put the device
' in a standby status, blink the cradle LED orange and set m_AutoProcessTime from
' WaitingTimeForAutoProcess. Much of the state is global: g_Cradles, g_Setting, g_AppLog and the
' selected-device arrays.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports DockingE2.SDMBASE
Imports DockingE2.General
Imports System.Threading
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Makes a throwaway frmStatus only to get its type for the owned-form lookup. If one is
    ''' already owned, the new one is disposed and the existing window is restored and refreshed, so
    ''' there is at most one status window per main form.
    ''' </summary>
    Private Sub ShowResult_(ByVal Value As Short)

        Dim defrm As New frmStatus
        Dim frm As frmStatus = g_ClsOther.GetOwnedFormByType(Me, defrm.GetType)
        '未起動だったら起動する
        If frm Is Nothing Then
            Me.AddOwnedForm(defrm)
            defrm.Show()
            defrm.RefreshResult(Value)
        Else
            defrm.Dispose()
            defrm = Nothing
            '起動済なのでフォアグラウンドへ持ってくる
            frm.Visible = True
            If frm.WindowState = FormWindowState.Minimized Then
                frm.WindowState = FormWindowState.Normal
            End If
            frm.Show()
            frm.RefreshResult(Value)
        End If

        ' Runs on both paths, after the status window shows Value; the main form's minimize box is
        ' then turned off.
        CommandEnable(-1)
        Me.MinimizeBox = False

    End Sub

    ''' <summary>
    ''' Shortcut dispatcher. Shift+Control branches are tested before the plain Control ones that
    ''' share a key (D), so the combined chord is matched first.
    ''' </summary>
    Private Sub frmMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.F5 Then
            RefreshDeviceList()

        ElseIf e.KeyCode = Keys.D1 Then
            ' Path and Model are fixed here; the Select picks the log reader class by model. The
            ' three listed models match but read nothing.
            Dim Path As String = "C:\Temp\GW-3(CX) 1X6010043RN.DAT"
            Dim Model As String = "GW-3(CX)"
            Select Case Model
                Case "GX-Force"
                    Dim obj As New GXForce
                    obj.Model = Model
                    obj.ReadLog(Path)
                    obj = Nothing
                Case "GX-6100", "9000Series", "EAGLE3"
                Case Else
                    If is04(Model) Then
                        Dim obj As New Welretro(Model)
                        obj.Model = Model
                        obj.ReadLog(Path)
                        obj = Nothing
                    ElseIf isGW3(Model) Then
                        Dim obj As New GW3("")
                        obj.Model = Model
                        obj.ReadLog(Path)
                        obj = Nothing
                    End If
            End Select

        ElseIf e.KeyCode = Keys.D2 Then

        ElseIf e.KeyCode = Keys.D3 Then

        ElseIf e.KeyCode = Keys.F1 Then
            ' One timestamp is taken before the loop so every cradle's flash read uses the same
            ' time.
            Dim getDate As Date
            Dim dev As BaseDevice
            Dim Ret As Integer

            getDate = Now
            Try
                For i As Integer = 0 To g_Cradles.Count - 1
                    dev = g_Cradles(i).Device
                    If dev Is Nothing = False Then
                        ' Each device writes to log\<valid serial>_<model>.DAT under the startup
                        ' directory.
                        Dim filePath As String = StartupDirectory & "\log\" & ValideName(dev.SerialNo) & "_" & dev.Model & ".DAT"
                        Ret = dev.FlashMemoryPartRead(filePath, dev.Cradle.SerialNumber.Read, getDate)
                    End If
                Next
            Catch ex As Exception
            End Try

        ElseIf e.KeyCode = Keys.Delete Then
            DeleteDevice()

            '強制圧縮
        ElseIf e.KeyCode = Keys.F12 Then
            ' Each comparison is evaluated and then compared with False, so this exits unless the
            ' status is STANDBY or POLLING_STOPPED.
            If Me.Status = EnumStatus.STANDBY = False And Me.Status = EnumStatus.POLLING_STOPPED = False Then
                Exit Sub
            End If
            If checkStatus(BaseDevice.EnumStatus.Download) = True Then Exit Sub
            ' Compaction runs only with polling stopped; a non-zero return means polling could not
            ' be disabled, so nothing is touched.
            If PollingEnable(False) <> 0 Then Exit Sub
            Cursor.Current = Cursors.WaitCursor
            g_ClsOther.CompactMDB(g_Setting.DataLocation, "")
            Cursor.Current = Cursors.Default
            PollingEnable(True)

        ElseIf e.Alt And e.KeyCode = Keys.O Then
            ShowDeviceForm(True)

        ElseIf e.Control And e.KeyCode = Keys.E Then
            ShowDeviceForm(False)

        ElseIf e.Alt And e.KeyCode = Keys.E Then
            mniEdit_Click(sender, e)

        ElseIf e.Alt And e.KeyCode = Keys.D Then
            mniDownload_Click(sender, e)

        ElseIf e.Alt And e.KeyCode = Keys.C Then
            mniClearLogs_Click(sender, e)

        ElseIf e.Alt And e.KeyCode = Keys.R Then
            For i As Integer = 0 To lvwDevice.Items.Count - 1
                lvwDevice.Items.Item(i).BackColor = Color.LightGreen
            Next

        ElseIf e.Alt And e.KeyCode = Keys.B Then
            For i As Integer = 0 To lvwDevice.Items.Count - 1
                lvwDevice.Items.Item(i).BackColor = Color.BlanchedAlmond
            Next

        ElseIf e.Alt And e.KeyCode = Keys.P Then
            mniPowerOff_Click(sender, e)

        ElseIf e.Shift And e.Control And e.KeyCode = Keys.D Then
            g_AppLog.Mode = AppLog.EnumLogMode.DEBUG
            g_Setting.LogListMode = 2
            WriteLogList(ENUM_LOG_LIST_MODE.DEBUG, "Debug Mode")

        ElseIf e.Control And e.KeyCode = Keys.D Then
            g_AppLog.Mode = AppLog.EnumLogMode.DEBUG
            g_Setting.LogListMode = 1
            WriteLogList(ENUM_LOG_LIST_MODE.NORMAL, "Debug Log")

        ElseIf e.Shift And e.Control And e.KeyCode = Keys.Q Then
            StopThread()
            ' Pumps messages while waiting so the UI stays live until the stopped thread brings
            ' the status back to STANDBY.
            While g_MainForm.Status <> EnumStatus.STANDBY
                Thread.Sleep(100)
                System.Windows.Forms.Application.DoEvents()
            End While
            Dim i As Integer = 0
            While i <= g_Cradles.Count - 1
                Try
                    WriteLogList(ENUM_LOG_LIST_MODE.DEBUG, "Force DN Check")
                    Dim dev As BaseDevice = g_Cradles(i).Device
                    If dev Is Nothing = False Then
                        Dim CurDensity As Integer = dev.NowDensityValueRead()
                    End If

                Finally
                    ' The index is advanced in Finally so it moves on even when the body fails.
                    i = i + 1
                End Try
            End While

        ElseIf e.Shift And e.Control And e.KeyCode = Keys.R Then
            lstLog.Items.Clear()
            WriteLogList(ENUM_LOG_LIST_MODE.DEBUG, "Release Mode")
            g_AppLog.Mode = AppLog.EnumLogMode.RELEASE
            g_Setting.LogListMode = 1

        ElseIf e.Shift And e.Control And e.KeyCode = Keys.N Then
            lstLog.Items.Clear()
            WriteLogList(ENUM_LOG_LIST_MODE.DEBUG, "(Release Mode)")
            g_AppLog.Mode = AppLog.EnumLogMode.RELEASE
            g_Setting.LogListMode = 2

        ElseIf e.Shift And e.Control And e.KeyCode = Keys.P Then
            If g_AppLog.Mode = AppLog.EnumLogMode.DEBUG Then
                WriteLogList(ENUM_LOG_LIST_MODE.DEBUG, "Polling Enabled")
            End If

        ElseIf e.Shift And e.Control And e.KeyCode = Keys.S Then
            If g_AppLog.Mode = AppLog.EnumLogMode.DEBUG Then
                WriteLogList(ENUM_LOG_LIST_MODE.DEBUG, "Polling Disabled")
            End If

        ElseIf e.Shift And e.Control And e.KeyCode = Keys.C Then
            ShowResult(FormResultStatus.STATUS_GOOD)

        ElseIf e.Shift And e.Control And e.KeyCode = Keys.T Then
            ShowResult(FormResultStatus.STATUS_BAD)

        ElseIf e.Shift And e.Control And e.KeyCode = Keys.A Then
            ShowResult(FormResultStatus.STATUS_ALARM)

        End If


    End Sub


    ''' <summary>
    ''' Loops until g_LoadTestInterval goes negative, alternating by Count: odd runs calibration,
    ''' even runs bump. The check comes after the first due run, so at least one run happens.
    ''' Example: the thread name has no "FromCal", so Count=0 and bump runs; Count becomes 1; after
    ''' the interval, calibration runs, and so on.
    ''' </summary>
    Private Sub ExecuteAlternately()
        Dim stTime As DateTime = Now
        Dim FirstExecute As Boolean = True
        Dim Count As Integer
        Dim ErrMsg As String

        Try
            ' A thread name containing "FromCal" starts Count at 1, so calibration comes first.
            If InStr(m_CommandThread.Name, "FromCal") > 0 Then
                Count = 1
            Else
                Count = 0
            End If
            While True
                ' stTime starts at Now, so the first process runs on the first pass with no wait.
                If Now >= stTime Then
                    FirstExecute = True
                    If Count Mod 2 = 1 Then
                        StartCalibrationProcess()
                    Else
                        StartBumpProcess(False, False)
                    End If
                    ' The next run is due g_LoadTestInterval seconds after this one started.
                    stTime = Now.AddSeconds(g_LoadTestInterval)
                    Count = Count + 1
                End If
                If g_LoadTestInterval < 0 Then Exit While
                ' After each run, Count has already been incremented, so the selected devices are
                ' marked standby for the next process, not the one just started.
                If FirstExecute = True Then
                    FirstExecute = False
                    For i As Integer = 1 To m_selectedDeviceIDAry.Count
                        Dim Dev As BaseDevice = g_Cradles.DeviceBySerialNo(m_selectedDeviceIDAry(i - 1), m_selectedModelAry(i - 1))
                        If Not Dev Is Nothing Then
                            If Count Mod 2 = 1 Then
                                Dev.Status = BaseDevice.EnumStatus.CalibrationStandby
                            Else
                                Dev.Status = BaseDevice.EnumStatus.BumpStandby
                            End If
                        End If
                    Next
                    ' The last run cleared Application on the cylinders it finished; the next run needs them again.
                    For Each row As DataRow In dtbSolenoidAndGas.Rows
                        row("Application") = 1
                    Next
                    RefreshDeviceListStatus()
                End If
                ' The loop polls once a second, so the interval is accurate to about one second.
                Thread.Sleep(1000)
            End While
        Catch thr_ex As ThreadAbortException

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            ErrMsg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(ErrMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
        End Try


    End Sub

    ''' <summary>
    ''' Sets the device to Standby, then checks whether a bump is due from its last bump date. If
    ''' the last bump date is #1/1/1900#, the last calibration date is used instead. A due bump
    ''' exits early, so calibration is checked only when no bump is pending.
    ''' </summary>
    Friend Sub CheckBumpAndCalibrationDate(ByVal dev As BaseDevice)
        Dim AppDBCon As OleDbCon = Nothing
        Dim Ret As Integer
        Const MaxNumberOfRecord As Integer = 1

        Try
            Dim BumpInterval As Integer = dev.BumpInterval.Read
            dev.Status = BaseDevice.EnumStatus.Standby

            Dim lastBumpDate As Date = LeastBumpDate(dev.SerialNo)
            If lastBumpDate <> #1/1/1900# Then
                '最後のバンプテスト日+バンプ間隔 < 現在時刻

                If g_Setting.AutoBumpTest = True AndAlso dev.AutoBumpProcDone = False AndAlso Now > lastBumpDate.AddDays(BumpInterval) Then
                    ' Auto processes start after WaitingTimeForAutoProcess seconds; the later
                    ' scheduling code reads this time.
                    m_AutoProcessTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoProcess)
                    dev.Status = BaseDevice.EnumStatus.BumpStandby
                    Ret = dev.Cradle.CradleLEDWrite(BaseCradle.EnumLED.BLINK_ORANGE, BaseCradle.EnumLEDPosition.BUMP)
                    Exit Sub
                Else
                End If

            Else
                lastBumpDate = LeastCalDate(dev.SerialNo)
                If g_Setting.AutoBumpTest = True AndAlso dev.AutoBumpProcDone = False AndAlso Now > lastBumpDate.AddDays(dev.BumpInterval.Read) Then
                    m_AutoProcessTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoProcess)
                    dev.Status = BaseDevice.EnumStatus.BumpStandby
                    Ret = dev.Cradle.CradleLEDWrite(BaseCradle.EnumLED.BLINK_ORANGE, BaseCradle.EnumLEDPosition.BUMP)
                    Exit Sub
                Else
                End If
            End If

            ' Reached only when no bump was queued; forAuto True allows the calibration to be
            ' queued.
            CheckCalibrationDate(dev, True)

        Catch ta As Threading.ThreadAbortException

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Queues a calibration when auto calibration is on, this device's auto calibration is not
    ''' done, forAuto is True, and either the interval since the last calibration has passed or
    ''' AutoCalibrationEveryTime is set.
    ''' </summary>
    Private Sub CheckCalibrationDate(ByVal dev As BaseDevice, ByVal forAuto As Boolean)
        Dim Ret As Integer
        Const MaxNumberOfRecord As Integer = 1
        Dim lastCalDate As Date

        ' The date lookup sits outside the Try, so its errors go to the caller.
        lastCalDate = LeastCalDate(dev.SerialNo)

        Try
            If g_Setting.AutoCalibration = True AndAlso dev.AutoCalProcDone = False Then
                ' Example: CalibrationInterval 180 with the last calibration 181 days ago is due;
                ' with AutoCalibrationEveryTime it is due at any age.
                If (Now > lastCalDate.AddDays(dev.CalibrationInterval.Read) OrElse g_Setting.AutoCalibrationEveryTime = True) AndAlso forAuto = True Then
                    m_AutoProcessTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoProcess)
                    dev.Status = BaseDevice.EnumStatus.CalibrationStandby
                    Ret = dev.Cradle.CradleLEDWrite(BaseCradle.EnumLED.BLINK_ORANGE, BaseCradle.EnumLEDPosition.CAL)

                Else
                End If
            End If


        Catch ta As Threading.ThreadAbortException

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Checks the twelve common cylinder slots, 0 to 11, and logs one line for each valid slot that
    ''' is expired or near expiry.
    ''' </summary>
    Private Sub checkExpiration()
        Dim errMsg As String
        Dim r As SDMBASE.StructureCylinder
        Dim cal As Date

        Try
            For i As Integer = 0 To 11
                r = g_Setting.CommonCylinder(i)
                If r.valid = True Then
                    ' Expired means today is after the cylinder's date; that case takes precedence
                    ' over the notice below.
                    If Today > CDateFinland(g_Setting.CommonCylinder(i).YYYMMDD, False) Then
                        WriteLogList(1, g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message051"), g_Setting.CommonCylinder(i).CylinderName, "", ""))

                    ElseIf Today > CDateFinland(g_Setting.CommonCylinder(i).YYYMMDD, False).AddDays(-g_Setting.ReCalibrationNotice) Then

                        WriteLogList(1, g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message634"), g_Setting.CommonCylinder(i).CylinderName, "", ""))

                    End If
                End If
            Next
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            errMsg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(errMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' The flags start False before ElemNumbers is called. The command panel is disabled only when
    ''' sm and sc are both True, and enabled in every other case.
    ''' </summary>
    Private Sub lvwDevice_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lvwDevice.SelectedIndexChanged

        Dim sn As Boolean = False
        Dim sm As Boolean = False
        Dim sc As Boolean = False

        ElemNumbers(sn, sm, sc)
        'してはいけないソフトキーを抑制している
        If sm And sc Then
            pnlCommand.Enabled = False
        Else
            pnlCommand.Enabled = True

        End If

    End Sub

    Private Sub btnAlarmCheck_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnAlarmCheck.Click
        Dim ErrMsg As String
        Try
            ' An upper bound of 0 or more means at least one owned form is open; the manual alarm
            ' check runs only when none are open.
            If OwnedForms.GetUpperBound(0) >= 0 Then
                ErrMsg = g_ClsAppMessage.GetMessage("Message040")
                MessageBox.Show(ErrMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                ManualAlarmCheck()
            End If

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            ErrMsg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(ErrMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
        End Try

    End Sub

End Class
