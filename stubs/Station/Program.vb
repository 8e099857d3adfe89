' Stand-in for a docking station with a docked gas detector, for running DockingE2 without hardware.
' Makes a pty pair with socat (or uses given ones), announces the station the way Windows would
' (HKLM\SYSTEM\CurrentControlSet\Enum\USB\VID_10C4&PID_EA60\<instance>\Device Parameters\PortName in
' Mono's registry, MONO_REGISTRY_PATH; read back by stubs/System.Management), answers the serial protocol
' (Station.vb, Detector.vb) and the network search on TCP 127.0.0.1:1024, and removes the registry key
' when it stops. Usage: see Usage() below and the README.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Microsoft.Win32

''' <summary>
''' Runs a fake docking station and docked detector that the program can talk to without hardware.
''' Main reads the options, docks a detector, makes a pty pair with socat unless both ends are
''' given, writes the registry key, then starts background threads for the serial loop, the TCP
''' listener and the control inputs. Both loops collect bytes up to EOT and pass each frame to
''' Answer, which resends the last reply when the data is a lone NAK and otherwise asks the Station.
''' Answer and Command share m_Lock, so control changes never interleave with a reply. Main blocks
''' on m_Quit, which quit, SIGINT, SIGTERM or the serial stream ending sets, and then removes the
''' key and stops socat.
''' </summary>
Public Module Program
    Private Const UsbKey As String = "SYSTEM\CurrentControlSet\Enum\USB\VID_10C4&PID_EA60"

    Private m_Station As Station
    Private m_Lock As New Object
    Private m_Instance As String = "STANDIN1"
    Private m_PortName As String          ' program side (PortName in the registry)
    Private m_DevicePath As String        ' stand-in side
    Private m_Socat As Process
    Private m_Model As String = "GXForce"
    Private m_Serial As String = "SIM0000001"
    Private m_Quit As New ManualResetEvent(False)
    Private m_Verbose As Boolean
    Private m_LastReply As New Dictionary(Of String, String)
    Private m_Announced As Boolean

    Sub Usage()
        Console.WriteLine("StationStandIn [--model GXForce|CO-04|CX-04|..-04|GW3|GW-3(CO)..|GX6100|NineK|EAGLE3|none]")
        Console.WriteLine("              [--dir DIR] [--pty STANDIN_SIDE --port PROGRAM_SIDE] [--instance NAME]")
        Console.WriteLine("              [--serial SN] [--station-serial SN] [--lan-port 1024|0] [--no-gas] [--no-flow]")
        Console.WriteLine("              [--zero-pass 0|1] [--span-pass 0|1] [--gxforce-block N] [--last-test DAYS] [--verbose]")
        Console.WriteLine("Commands (stdin, or a line in DIR/control, or signals): out | in [model] | off | gas on|off | flow on|off | status | quit")
        Console.WriteLine("SIGUSR1 takes the detector out / puts it back; SIGINT/SIGTERM stop.")
    End Sub

    Function Main(ByVal args() As String) As Integer
        Dim dir As String = Path.Combine(Path.GetTempPath(), "dockinge2-station")
        Dim stationSerial As String = "SDMSIM0001"
        Dim lanPort As Integer = 1024
        Dim noGas, noFlow As Boolean
        Dim i As Integer = 0
        While i < args.Length
            Dim a As String = args(i).ToLower()
            Dim v As String = If(i + 1 < args.Length, args(i + 1), "")
            Select Case a
                Case "--model" : m_Model = v : i += 1
                Case "--dir" : dir = v : i += 1
                Case "--pty" : m_DevicePath = v : i += 1
                Case "--port" : m_PortName = v : i += 1
                Case "--instance" : m_Instance = v : i += 1
                Case "--serial" : m_Serial = v : i += 1
                Case "--station-serial" : stationSerial = v : i += 1
                Case "--lan-port" : lanPort = CInt(v) : i += 1
                Case "--no-gas" : noGas = True
                Case "--no-flow" : noFlow = True
                Case "--zero-pass" : Detector.ZeroPassChar = v : Detector.ZeroFailChar = If(v = "1", "0", "1") : i += 1
                Case "--span-pass" : Detector.SpanPassChar = v : Detector.SpanFailChar = If(v = "1", "0", "1") : i += 1
                Case "--gxforce-block" : Detector.GXForceBlockSize = CInt(v) : i += 1
                Case "--last-test" : Detector.LastTestDays = CInt(v) : i += 1
                Case "--verbose", "-v" : m_Verbose = True
                Case Else
                    Usage()
                    Return 2
            End Select
            i += 1
        End While

        m_Station = New Station(stationSerial)
        m_Station.NoGas = noGas
        m_Station.NoFlow = noFlow
        If Not Dock(m_Model) Then
            Usage()
            Return 2
        End If

        Directory.CreateDirectory(dir)
        If m_DevicePath Is Nothing Then
            m_PortName = Path.Combine(dir, "ttyPC")
            m_DevicePath = Path.Combine(dir, "ttySTN")
            StartSocat()
        ElseIf m_PortName Is Nothing Then
            Console.Error.WriteLine("--pty needs --port (the program's end of the pty pair)")
            Return 2
        End If

        Dim reader As New FileStream(m_DevicePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
        Dim writer As New FileStream(m_DevicePath, FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)

        Announce()
        Console.WriteLine("Station " & m_Station.StationModel & " " & m_Station.Serial.Trim() & " on " & m_PortName & ", detector: " & Describe())

        Dim serialThread As New Thread(Sub() SerialLoop(reader, writer))
        serialThread.IsBackground = True
        serialThread.Start()
        If lanPort > 0 Then
            Dim lanThread As New Thread(Sub() LanLoop(lanPort))
            lanThread.IsBackground = True
            lanThread.Start()
        End If
        StartControl(Path.Combine(dir, "control"))

        m_Quit.WaitOne()
        Withdraw()
        If m_Socat IsNot Nothing AndAlso Not m_Socat.HasExited Then m_Socat.Kill()
        Console.WriteLine("Station stopped.")
        Return 0
    End Function

    ' Puts a detector of the given model in the station ("none" = empty). False for an unknown model.
    Private Function Dock(ByVal model As String) As Boolean
        If model.ToLower() = "none" Then
            m_Station.Detector = Nothing
            If m_Station.StationModel Is Nothing Then m_Station.StationModel = "SDM-Force"
            Return True
        End If
        Dim d As Detector = Detector.Create(model, m_Serial)
        If d Is Nothing Then Return False
        m_Station.Detector = d
        m_Station.Docked = True
        Select Case d.Kind
            Case DetectorKind.GXForce : m_Station.StationModel = "SDM-Force"
            Case DetectorKind.Welretro : m_Station.StationModel = "SDM-04"
            Case DetectorKind.GW3 : m_Station.StationModel = "SDM-GW3"
        End Select
        Return True
    End Function

    Private Function Describe() As String
        Dim d As Detector = m_Station.Detector
        If d Is Nothing Then Return "none"
        Return d.Model & " " & d.Serial.Trim() & If(m_Station.Docked, "", " (taken out)") & If(d.PoweredOn, "", " (off)")
    End Function

    Private Sub StartSocat()
        For Each f As String In New String() {m_PortName, m_DevicePath}
            If File.Exists(f) Then File.Delete(f)
        Next
        Dim psi As New ProcessStartInfo("socat", "pty,raw,echo=0,link=" & m_PortName & " pty,raw,echo=0,link=" & m_DevicePath)
        psi.UseShellExecute = False
        m_Socat = Process.Start(psi)
        Dim until As Date = Now.AddSeconds(5)
        While Not (File.Exists(m_PortName) AndAlso File.Exists(m_DevicePath))
            If Now > until OrElse m_Socat.HasExited Then Throw New IOException("socat did not make the pty pair")
            Thread.Sleep(50)
        End While
    End Sub

    ' Plugs the station in: the USB enumeration key with PortName that GetCommPort/ConfirmCommPort read.
    Private Sub Announce()
        SyncLock m_Lock
            Dim k As RegistryKey = Registry.LocalMachine.CreateSubKey(UsbKey & "\" & m_Instance & "\Device Parameters")
            k.SetValue("PortName", m_PortName)
            k.Close()
            m_Announced = True
        End SyncLock
    End Sub

    ' Unplugs it: removes the instance key again.
    Private Sub Withdraw()
        SyncLock m_Lock
            If Not m_Announced Then Return
            Try
                Dim usb As RegistryKey = Registry.LocalMachine.OpenSubKey(UsbKey, True)
                If usb IsNot Nothing Then
                    usb.DeleteSubKeyTree(m_Instance, False)
                    usb.Close()
                End If
            Catch ex As Exception
                Console.Error.WriteLine("registry: " & ex.Message)
            End Try
            m_Announced = False
        End SyncLock
    End Sub

    ' Reads frames (up to EOT) from the pty and answers each.
    Private Sub SerialLoop(ByVal reader As FileStream, ByVal writer As FileStream)
        Dim buf(4095) As Byte
        Dim pending As New Text.StringBuilder
        Try
            Do
                Dim n As Integer = reader.Read(buf, 0, buf.Length)
                If n <= 0 Then Exit Do
                pending.Append(Latin1.GetString(buf, 0, n))
                Do
                    Dim text As String = pending.ToString()
                    Dim e As Integer = text.IndexOf(EOT)
                    If e < 0 Then Exit Do
                    pending.Remove(0, e + 1)
                    Dim reply As String = Answer(text.Substring(0, e + 1))
                    If reply IsNot Nothing Then
                        Dim b() As Byte = Latin1.GetBytes(reply)
                        writer.Write(b, 0, b.Length)
                        writer.Flush()
                    End If
                Loop
            Loop
        Catch ex As ThreadAbortException
        Catch ex As Exception
            Console.Error.WriteLine("serial: " & ex.Message)
        End Try
        m_Quit.Set()
    End Sub

    ' One request frame in, one reply frame out (Nothing = stay silent).
    Private Function Answer(ByVal frame As String) As String
        Dim req As Request = Nothing
        If Not Request.Parse(frame, req) Then Return Nothing
        Dim reply As String
        SyncLock m_Lock
            Dim key As String = req.Channel & req.Command & req.SubCommand
            If req.Data = NAK AndAlso m_LastReply.ContainsKey(key) Then
                reply = m_LastReply(key)        ' "say again"
            Else
                reply = m_Station.Handle(req)
                If reply IsNot Nothing Then m_LastReply(key) = reply
            End If
        End SyncLock
        If m_Verbose Then
            Console.WriteLine(Now.ToString("HH:mm:ss.fff") & " > " & Visible(frame))
            Console.WriteLine(Now.ToString("HH:mm:ss.fff") & " < " & If(reply Is Nothing, "(no answer)", Visible(If(reply.Length > 80, reply.Substring(0, 80) & "...", reply))))
        End If
        Return reply
    End Function

    Private Function Visible(ByVal s As String) As String
        Dim sb As New Text.StringBuilder
        For Each c As Char In s
            If AscW(c) < 32 OrElse AscW(c) > 126 Then sb.Append("<" & Hex(AscW(c)).PadLeft(2, "0"c) & ">") Else sb.Append(c)
        Next
        Return sb.ToString()
    End Function

    ' The network search (frmNetSearch / PingSDM): TCP on 127.0.0.1, same frames (channel 00).
    Private Sub LanLoop(ByVal port As Integer)
        Dim listener As TcpListener
        Try
            listener = New TcpListener(IPAddress.Loopback, port)
            listener.Start()
        Catch ex As Exception
            Console.Error.WriteLine("LAN port " & port & ": " & ex.Message)
            Return
        End Try
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim t As New Thread(Sub() LanClient(client))
            t.IsBackground = True
            t.Start()
        Loop
    End Sub

    Private Sub LanClient(ByVal client As TcpClient)
        Try
            Using client
                Dim ns As NetworkStream = client.GetStream()
                Dim buf(4095) As Byte
                Dim pending As New Text.StringBuilder
                Do
                    Dim n As Integer = ns.Read(buf, 0, buf.Length)
                    If n <= 0 Then Exit Do
                    pending.Append(Latin1.GetString(buf, 0, n))
                    Do
                        Dim text As String = pending.ToString()
                        Dim e As Integer = text.IndexOf(EOT)
                        If e < 0 Then Exit Do
                        pending.Remove(0, e + 1)
                        Dim reply As String = Answer(text.Substring(0, e + 1))
                        If reply IsNot Nothing Then
                            Dim b() As Byte = Latin1.GetBytes(reply)
                            ns.Write(b, 0, b.Length)
                        End If
                    Loop
                Loop
            End Using
        Catch
        End Try
    End Sub

    ' Commands from stdin, from a file DIR/control (read and deleted), and from signals.
    Private Sub StartControl(ByVal controlFile As String)
        Dim stdinThread As New Thread(Sub()
                                          Try
                                              Do
                                                  Dim line As String = Console.In.ReadLine()
                                                  If line Is Nothing Then Exit Do
                                                  Command(line)
                                              Loop
                                          Catch
                                          End Try
                                      End Sub)
        stdinThread.IsBackground = True
        stdinThread.Start()

        Dim fileThread As New Thread(Sub()
                                         Do
                                             Thread.Sleep(300)
                                             Try
                                                 If File.Exists(controlFile) Then
                                                     Dim lines() As String = File.ReadAllLines(controlFile)
                                                     File.Delete(controlFile)
                                                     For Each l As String In lines
                                                         Command(l)
                                                     Next
                                                 End If
                                             Catch
                                             End Try
                                         Loop
                                     End Sub)
        fileThread.IsBackground = True
        fileThread.Start()

        Dim sigThread As New Thread(Sub()
                                        Dim sigs() As Mono.Unix.UnixSignal = {
                                            New Mono.Unix.UnixSignal(Mono.Unix.Native.Signum.SIGINT),
                                            New Mono.Unix.UnixSignal(Mono.Unix.Native.Signum.SIGTERM),
                                            New Mono.Unix.UnixSignal(Mono.Unix.Native.Signum.SIGUSR1)}
                                        Do
                                            Dim k As Integer = Mono.Unix.UnixSignal.WaitAny(sigs)
                                            If k = 2 Then
                                                sigs(2).Reset()
                                                Command(If(m_Station.Docked, "out", "in"))
                                            ElseIf k >= 0 AndAlso k < 2 Then
                                                Command("quit")
                                            End If
                                        Loop
                                    End Sub)
        sigThread.IsBackground = True
        sigThread.Start()
    End Sub

    Private Sub Command(ByVal line As String)
        Dim w() As String = line.Trim().Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        If w.Length = 0 Then Return
        SyncLock m_Lock
            Select Case w(0).ToLower()
                Case "out"
                    m_Station.Docked = False
                    ' A direct-linked (GhostSDM) detector is its own USB device: taking it out unplugs the port.
                    If m_Station.IsGhost Then Withdraw()
                Case "in"
                    m_Station.PoweredOff = False
                    If w.Length > 1 Then
                        If Not Dock(w(1)) Then Console.WriteLine("unknown model " & w(1))
                    ElseIf m_Station.Detector IsNot Nothing Then
                        m_Station.Docked = True
                        If Not m_Station.Detector.PoweredOn Then m_Station.Detector.PowerOn()
                    End If
                    If m_Station.IsGhost AndAlso Not m_Announced Then Announce()
                Case "off"
                    If m_Station.Detector IsNot Nothing Then m_Station.Detector.PowerOff()
                Case "gas"
                    m_Station.NoGas = (w.Length > 1 AndAlso w(1).ToLower() = "off")
                Case "flow"
                    m_Station.NoFlow = (w.Length > 1 AndAlso w(1).ToLower() = "off")
                Case "status"
                Case "quit", "exit", "q"
                    m_Quit.Set()
                    Return
                Case Else
                    Console.WriteLine("commands: out | in [model] | off | gas on|off | flow on|off | status | quit")
                    Return
            End Select
            Console.WriteLine("detector: " & Describe() & If(m_Station.NoGas, ", cylinders empty", "") & If(m_Station.NoFlow, ", no flow", ""))
        End SyncLock
    End Sub
End Module
