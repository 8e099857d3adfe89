Imports System.IO
Imports System.Linq
Imports System.Net
Imports System.Net.Sockets
Imports DockingE2

''' <summary>
''' The test engine run from the main window against the station stand-in with a docked GX-Force: calibration,
''' bump test, sensor/cylinder choice, alarm check, result window and mail, cancel. Each test docks the detector afresh: about 30 s, then the test itself.
''' </summary>
Public Class EngineJobTests
    Implements IDisposable

    Private m_Station As StationStandIn
    Private ReadOnly m_Answers As New List(Of Timer)

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A test thread still running would go on with the next test's globals (g_MainForm, g_Cradles): let it
        ' end, or cancel it, before the window closes.
        If g_MainForm IsNot Nothing AndAlso Not WaitFor(Function() Not Running(), 60) Then
            m_Answers.Add(Answer("MessageBoxForm", "OK"))
            g_MainForm.btnCancel.PerformClick()
            WaitFor(Function() Not Running(), 30)
        End If
        For Each t As Timer In m_Answers
            t.Dispose()
        Next
        If g_MainForm IsNot Nothing Then
            For Each f As Form In g_MainForm.OwnedForms
                f.Dispose()
            Next
        End If
        CloseMain()
        If m_Station IsNot Nothing Then m_Station.Dispose()
    End Sub

    ' Starts the stand-in and the program, sets the cylinders as the Cylinders window saves them, and waits
    ' until the detector is docked and idle.
    Private Sub StartDocked(ByVal ParamArray options() As String)
        m_Station = New StationStandIn("GXForce", options)
        StartMain()
        SetCylinders()
        ' Idle for 3 s: the docking pass has read the settings and logs and refreshed the list.
        Dim since As Date = Date.MaxValue
        Assert.True(WaitFor(Function()
                                If Docked() Is Nothing OrElse Docked().Status <> BaseDevice.EnumStatus.Standby OrElse g_MainForm.lvwDevice.Items.Count = 0 Then
                                    since = Date.MaxValue
                                    Return False
                                End If
                                If since = Date.MaxValue Then since = Now
                                Return Now >= since.AddSeconds(3)
                            End Function, 60), "detector not docked")
    End Sub

    ' Is the main window's test thread (calibration, bump test, alarm check) running?
    Private Function Running() As Boolean
        Dim field As Reflection.FieldInfo = GetType(frmMain).GetField("m_CommandThread", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Dim t As Threading.Thread = TryCast(field.GetValue(g_MainForm), Threading.Thread)
        Return t IsNot Nothing AndAlso t.IsAlive
    End Function

    Private Function Docked() As BaseDevice
        Dim cra As BaseCradle = g_Cradles.CradleByPort(m_Station.PortName)
        If cra Is Nothing Then Return Nothing
        Return cra.Device
    End Function

    ' What the Cylinders window saves (frmCylinderGas.btnOK_Click): common cylinder 1 = the 4-gas mix and
    ' cylinder 2 = CO, as the stand-in holds them, on gas inlets 1 and 2.
    Private Sub SetCylinders()
        Dim c As SDMBASE.StructureCylinder = g_Setting.CommonCylinder(0)
        c.CylinderName = "MIX4" : c.valid = True : c.RealGas = True : c.YYYMMDD = Now.AddYears(1)
        g_Setting.CommonCylinder(0) = c
        c.CylinderName = "CO200"
        g_Setting.CommonCylinder(1) = c
        Dim gases(,) As String = {{"CH4", "50", "%LEL"}, {"O2", "12", "vol%"}, {"H2S", "25", "ppm"}, {"CO", "50", "ppm"}}
        For i As Integer = 0 To 3
            g_Setting.CommonCylinderGas(0, i) = New SDMBASE.strCylinderGas With {.GasName = gases(i, 0), .concentration = CSng(gases(i, 1)), .unit = gases(i, 2)}
        Next
        g_Setting.CommonCylinderGas(1, 0) = New SDMBASE.strCylinderGas With {.GasName = "CO", .concentration = 200, .unit = "ppm"}
        g_Setting.CommonInlet(0) = 1
        g_Setting.CommonInlet(1) = 2
        g_Setting.CommonCylinderWrite()
    End Sub

    ' Selects the detector's row in the main list and answers the dialogs of a test: frmSelectLZ (sensors, then
    ' cylinders) and the message boxes (confirmations).
    Private Sub SelectAndAnswer(Optional ByVal cylinderPage As Boolean = True)
        For Each item As ListViewItem In g_MainForm.lvwDevice.Items
            item.Selected = (Trim(item.SubItems(g_MainForm.chdSerialNo.Index).Text) = "SIM0000001")
        Next
        m_Answers.Add(Answer("frmSelectLZ", "Next"))
        If cylinderPage Then m_Answers.Add(Answer("frmSelectLZ", "OK"))
        m_Answers.Add(Answer("MessageBoxForm", "OK"))
    End Sub

    ' Presses a test button (enabled: no other test is running) and waits until the test thread has ended and
    ' the result window shows the detector's result in the column of test 0 (bump), 1 (calibration) or
    ' 2 (alarm check). Returns the detector's status then.
    Private Function RunTest(ByVal button As Button, ByVal test As Short, ByVal seconds As Integer) As BaseDevice.EnumStatus
        Dim dev As BaseDevice = Docked()
        Assert.True(button.Enabled AndAlso button.Visible, button.Name & " not enabled")
        button.PerformClick()
        Assert.True(WaitFor(Function() Not Running() AndAlso ResultRows(test).Length > 0 AndAlso Not ResultRows(test)(0).EndsWith(" "), seconds), "no result")
        Assert.Equal(frmMain.EnumStatus.STANDBY, g_MainForm.Status)
        Return dev.Status
    End Function

    ' The result window's rows: serial and the result (PASS/FAIL/ERROR) in the column of test 0 (bump),
    ' 1 (calibration) or 2 (alarm check).
    Private Function ResultRows(ByVal test As Short) As String()
        Dim rows As New List(Of String)
        For Each f As Form In g_MainForm.OwnedForms
            Dim frm As frmStatus = TryCast(f, frmStatus)
            If frm IsNot Nothing Then
                Dim col As ColumnHeader = {frm.chdBump, frm.chdCalibration, frm.chdAlarmCheck}(test)
                For Each item As ListViewItem In frm.lvwResult.Items
                    rows.Add(Trim(item.SubItems(frm.chdSerialNo.Index).Text) & " " & item.SubItems(col.Index).Text)
                Next
            End If
        Next
        Return rows.ToArray()
    End Function

    ' Manual calibration: it zeroes in air and spans every sensor with cylinder 1, then (setting
    ' AlarmCheckAfterCalibration, on by default) checks the alarms. Each sensor's latest calibration is kept
    ' (CLATESTHIST: before and after values, after = the cylinder's concentration) and the result window shows
    ' both passes.
    <Fact>
    Public Sub CalibrationPasses()
        StartDocked()
        SelectAndAnswer()
        RunTest(g_MainForm.btnCalibration, 1, 300)
        Assert.Equal({"SIM0000001 PASS"}, ResultRows(1))
        Assert.Equal({"SIM0000001 PASS"}, ResultRows(2))
        Assert.Equal(1, Count("SELECT COUNT(*) FROM CLATESTHIST WHERE GASNAME = 'CH4' AND CAL_AFTER = 50"))
        Assert.Equal(1, Count("SELECT COUNT(*) FROM CLATESTHIST WHERE GASNAME = 'O2' AND CAL_AFTER = 12"))
        Assert.Equal(4, Count("SELECT COUNT(*) FROM CLATESTHIST WHERE CAL_AFTER > CAL_BEFORE"))
    End Sub

    ' Manual bump test: it passes with the gas of cylinder 1: one BUMP row, every sensor judged a pass; then
    ' (setting AlarmCheckAfterBump, on by default) the alarm check runs. The result window shows both passes.
    ' While the gas flows the status label says so and Settings and Cylinders are off; afterwards Standby, on.
    <Fact>
    Public Sub BumpTestPasses()
        StartDocked()
        SelectAndAnswer()
        Dim shown As Func(Of String) = Function() g_MainForm.lblStatus.Text & " " & g_MainForm.btnConfig.Enabled & " " & g_MainForm.btnCylinders.Enabled
        Dim during As String = Nothing
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               Dim dev As BaseDevice = Docked()
                               If during Is Nothing AndAlso dev IsNot Nothing AndAlso dev.Status = BaseDevice.EnumStatus.Bump Then
                                   during = shown()
                               End If
                           End Sub
        m_Answers.Add(t)
        t.Start()
        RunTest(g_MainForm.btnBump, 0, 180)
        Assert.Equal(g_ClsAppMessage.GetMessage("Message104") & " False False", during)
        Assert.Equal(g_ClsAppMessage.GetMessage("Message101") & " True True", shown())
        Assert.Equal({"SIM0000001 PASS"}, ResultRows(0))
        Assert.Equal({"SIM0000001 PASS"}, ResultRows(2))
        Assert.Equal(1, Count("SELECT COUNT(*) FROM BUMP"))
        Assert.Equal(1, Count("SELECT COUNT(*) FROM BUMP WHERE GAS1JUDGE = 2 AND GAS2JUDGE = 2 AND GAS3JUDGE = 2 AND GAS4JUDGE = 2"))
    End Sub

    ' The bump test judges the concentrations the detector reads: with empty cylinders every sensor fails, and
    ' the calibration that follows on the same cylinder (setting CalibrationAfterTestFailure, on by default)
    ' records no new calibration.
    <Fact>
    Public Sub BumpTestFailsWithoutGas()
        StartDocked("--no-gas")
        SelectAndAnswer()
        RunTest(g_MainForm.btnBump, 0, 240)
        Assert.Equal({"SIM0000001 FAIL"}, ResultRows(0))
        Assert.Equal(1, Count("SELECT COUNT(*) FROM BUMP WHERE GAS1JUDGE = 1 AND GAS2JUDGE = 1 AND GAS3JUDGE = 1 AND GAS4JUDGE = 1"))
        Assert.Equal(0, Count("SELECT COUNT(*) FROM CLATESTHIST WHERE CAL_AFTER > CAL_BEFORE"))
    End Sub

    ' Sensor and cylinder choice: after the sensor page, frmSelectLZ shows the cylinder sequence the station planned: cylinder 1 (MIX4)
    ' on gas inlet 1 for all four sensors. Cancel leaves the detector idle and runs no test.
    <Fact>
    Public Sub SelectLZShowsCylinderAndCancelRunsNoTest()
        StartDocked()
        SelectAndAnswer(False)
        Dim seen As String = ""
        Dim t As New Timer With {.Interval = 300}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                   Dim dlg As frmSelectLZ = TryCast(f, frmSelectLZ)
                                   If dlg IsNot Nothing AndAlso dlg.btnOK.Text = "OK" AndAlso dlg.btnOK.Enabled Then
                                       t.Stop()
                                       Try
                                           For Each row As DataRow In dtbSolenoidAndGas.Rows
                                               seen &= row("CylinderName") & "/" & row("SolenoidNo") & "/" & row("CH4") & "/" & row("CO") & ";"
                                           Next
                                       Catch ex As Exception
                                           seen &= ex.Message
                                       End Try
                                       dlg.btnCancel.PerformClick()
                                   End If
                               Next
                           End Sub
        m_Answers.Add(t)
        t.Start()
        g_MainForm.btnBump.PerformClick()
        Assert.Equal("MIX4/2/50/50;", seen)
        Assert.Equal(BaseDevice.EnumStatus.Standby, Docked().Status)
        Assert.Equal(frmMain.EnumStatus.STANDBY, g_MainForm.Status)
        Assert.Equal(0, Count("SELECT COUNT(*) FROM BUMP"))
    End Sub

    ' Alarm check: it sees the station's photo sensors and microphone rise while the detector's LEDs and
    ' buzzer are on; it passes and is recorded.
    <Fact>
    Public Sub AlarmCheckPasses()
        StartDocked()
        SelectAndAnswer()
        Assert.Equal(BaseDevice.EnumStatus.AlarmCheckSuccess, RunTest(g_MainForm.btnAlarmCheck, 2, 120))
        Assert.Equal(1, Count("SELECT COUNT(*) FROM ALARM_CHECK"))
        Assert.Equal({"SIM0000001 PASS"}, ResultRows(2))
    End Sub

    ' Result mail: with mail on, the result of each detector goes to the mail server of the settings.
    <Fact>
    Public Sub ResultIsMailed()
        Using smtp As New SmtpListener
            StartDocked()
            g_Setting.SendEmail = True
            g_Setting.SendOnlyFail = False
            g_Setting.EmailServerIP = "127.0.0.1"
            g_Setting.SendFrom = "station@example.com"
            g_Setting.SendTo = "safety@example.com"
            SelectAndAnswer()
            Assert.Equal(BaseDevice.EnumStatus.AlarmCheckSuccess, RunTest(g_MainForm.btnAlarmCheck, 2, 120))
            Assert.True(WaitFor(Function() smtp.Messages.Count > 0, 20), "no mail")
            Dim mail As SmtpListener.Mail = smtp.Messages(0)
            Assert.Contains("RCPT TO:<safety@example.com>", mail.Envelope)
            Assert.Equal("Result of SIM0000001", Trim(mail.Subject))
            Assert.Contains("SIM0000001", mail.Body)
        End Using
    End Sub

    ' A closed message box counts as no open window: after "Select a device first." Calibration opens the sensor
    ' choice; while View Logs is open it refuses. The window runs in Application.Run, as Sub Main runs it: under
    ' Mono each message box then becomes an owned form of the main window.
    <Fact>
    Public Sub CalibrationStartsAfterMessageBox()
        StartDocked()
        Dim seen As New List(Of String)
        m_Answers.Add(OnForm("MessageBoxForm", Sub(f)
                                                   seen.Add("box")
                                                   Press(f, "OK")
                                               End Sub))
        m_Answers.Add(OnForm("frmSelectLZ", Sub(f)
                                                seen.Add("lz")
                                                Press(f, "Cancel")
                                            End Sub))
        Dim context As New ApplicationContext(g_MainForm)
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               t.Stop()
                               g_MainForm.btnCalibration.PerformClick()
                               g_MainForm.lvwDevice.Items(0).Selected = True
                               g_MainForm.btnCalibration.PerformClick()
                               g_MainForm.btnViewLogs.PerformClick()
                               g_MainForm.btnCalibration.PerformClick()
                               context.ExitThread()
                           End Sub
        m_Answers.Add(t)
        t.Start()
        Application.Run(context)
        Assert.Equal({"box", "lz", "box"}, seen)
    End Sub

    ' Cancel: Cancel during a bump test stops it; the main window returns to standby and no pass is recorded.
    <Fact>
    Public Sub CancelStopsRunningBump()
        StartDocked()
        SelectAndAnswer()
        g_MainForm.btnBump.PerformClick()
        Assert.True(WaitFor(Function() Docked().Status = BaseDevice.EnumStatus.Bump AndAlso g_MainForm.btnCancel.Visible, 60), "bump did not start")
        g_MainForm.btnCancel.PerformClick()
        Assert.True(WaitFor(Function() Not Running() AndAlso g_MainForm.Status = frmMain.EnumStatus.STANDBY, 60), "still running")
        Assert.NotEqual(BaseDevice.EnumStatus.BumpSuccess, Docked().Status)
        Assert.Equal(0, Count("SELECT COUNT(*) FROM BUMP WHERE GAS1JUDGE = 2"))
    End Sub

    ''' <summary>A minimal SMTP server on 127.0.0.1:25 that keeps each message's envelope and text.</summary>
    Private Class SmtpListener
        Implements IDisposable

        Public Class Mail
            Public Envelope As String
            Public Subject As String
            Public Body As String
        End Class

        Public ReadOnly Messages As New List(Of Mail)
        Private ReadOnly m_Listener As New TcpListener(IPAddress.Loopback, 25)
        Private ReadOnly m_Thread As Threading.Thread

        Public Sub New()
            m_Listener.Start()
            m_Thread = New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
            m_Thread.Start()
        End Sub

        Private Sub Serve()
            Try
                While True
                    Using client As TcpClient = m_Listener.AcceptTcpClient(), stream As NetworkStream = client.GetStream()
                        Dim reader As New StreamReader(stream)
                        Dim writer As New StreamWriter(stream) With {.AutoFlush = True, .NewLine = vbCrLf}
                        writer.WriteLine("220 localhost")
                        Dim envelope As New Text.StringBuilder
                        Do
                            Dim line As String = reader.ReadLine()
                            If line Is Nothing Then Exit Do
                            envelope.AppendLine(line)
                            Dim verb As String = line.ToUpperInvariant()
                            If verb.StartsWith("DATA") Then
                                writer.WriteLine("354 go on")
                                Dim m As New Mail With {.Envelope = envelope.ToString(), .Subject = "", .Body = ""}
                                Dim inHead As Boolean = True
                                Dim base64 As Boolean = False
                                Do
                                    line = reader.ReadLine()
                                    If line Is Nothing OrElse line = "." Then Exit Do
                                    If inHead AndAlso line = "" Then
                                        inHead = False
                                    ElseIf inHead AndAlso line.StartsWith("Subject: ") Then
                                        m.Subject = Decode(line.Substring(9))
                                    ElseIf inHead AndAlso line.ToLowerInvariant() = "content-transfer-encoding: base64" Then
                                        base64 = True
                                    ElseIf Not inHead Then
                                        m.Body &= line & If(base64, "", vbCrLf)
                                    End If
                                Loop
                                If base64 Then m.Body = Text.Encoding.UTF8.GetString(Convert.FromBase64String(m.Body))
                                SyncLock Messages
                                    Messages.Add(m)
                                End SyncLock
                                envelope.Clear()
                                writer.WriteLine("250 queued")
                            ElseIf verb.StartsWith("QUIT") Then
                                writer.WriteLine("221 bye")
                                Exit Do
                            Else
                                writer.WriteLine("250 ok")
                            End If
                        Loop
                    End Using
                End While
            Catch
            End Try
        End Sub

        ' A header text, or its RFC 2047 form =?utf-8?B?...?=.
        Private Shared Function Decode(ByVal value As String) As String
            Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(value, "^=\?[^?]+\?B\?([^?]*)\?=$", Text.RegularExpressions.RegexOptions.IgnoreCase)
            If Not m.Success Then Return value
            Return Text.Encoding.UTF8.GetString(Convert.FromBase64String(m.Groups(1).Value))
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            m_Listener.Stop()
        End Sub
    End Class

End Class
