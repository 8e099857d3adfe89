Imports System.IO
Imports System.Text
Imports System.Threading
Imports DockingE2

' The serial transport (BaseCommunication.SendCommand, clsSerial) against a station stand-in on
' the other end of a socat pty pair: text replies end at EOT, silence times out after
' m_CommTimeOut seconds, binary block replies arrive byte for byte.
Public Class TransportTests
    Implements IDisposable

    ''' <summary>
    ''' Code page 28591 maps each byte 0–255 to the char with the same code and back, so binary data
    ''' and checksums survive the String round trip unchanged.
    ''' </summary>
    Private Shared ReadOnly Latin1 As Encoding = Encoding.GetEncoding(28591)
    Private ReadOnly m_Dir As String
    Private ReadOnly m_Socat As Process
    Private ReadOnly m_Peer As FileStream
    Private ReadOnly m_PeerThread As Thread

    ' A station port as the station classes open it.
    Private Class Link
        Inherits BaseCommunication
        ''' <summary>
        ''' Opens the program-side pty end with the speed and parity string a station port is opened
        ''' with.
        ''' </summary>
        Public Sub New(ByVal pt As String)
            MyBase.New(pt, 921600, "EVEN")
        End Sub
        Public Function Sum(ByVal s As String) As String
            Return CalculateSum(s)
        End Function
        Public Function Last() As String
            Return LastCommand
        End Function
        ''' <summary>
        ''' Seconds SendCommand waits for a reply before it returns -1, which
        ''' SilenceTimesOutAfterCommTimeOut measures.
        ''' </summary>
        Public Sub SetTimeOut(ByVal sec As Single)
            m_CommTimeOut = sec
        End Sub
    End Class

    Public Sub New()
        ' Each test-class instance gets its own temp folder for the log and the two pty links, so
        ' runs never share ports.
        m_Dir = Path.Combine(Path.GetTempPath(), "comm" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(m_Dir)
        ' Only what the transport reads: the log (folder), the retry/timeout settings.
        StartupDirectory = m_Dir
        g_AppLog = New General.AppLog
        g_Setting = New Setting
        g_Setting.TimeOutA = 1
        ' socat joins two ptys in raw mode with echo off, so bytes pass unaltered and requests are
        ' not reflected back; link= puts symlinks at PortA and PortB.
        m_Socat = Process.Start(New ProcessStartInfo("socat", "pty,raw,echo=0,link=" & PortA & " pty,raw,echo=0,link=" & PortB) With {.UseShellExecute = False})
        Dim endTime As Date = Now.AddSeconds(5)
        ' Waits up to 5 s for both links; if they never appear, opening PortB with FileMode.Open
        ' throws and the test fails there.
        Do Until File.Exists(PortA) AndAlso File.Exists(PortB) OrElse Now > endTime
            Thread.Sleep(20)
        Loop
        ' A buffer size of 1 sends replies to the pty without holding them in a FileStream buffer.
        m_Peer = New FileStream(PortB, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
        m_PeerThread = New Thread(AddressOf Station)
        ' A background thread cannot keep the test process alive while its Read is blocked on the
        ' pty.
        m_PeerThread.IsBackground = True
        m_PeerThread.Start()
    End Sub

    Private ReadOnly Property PortA As String
        Get
            Return Path.Combine(m_Dir, "ttyA")
        End Get
    End Property

    Private ReadOnly Property PortB As String
        Get
            Return Path.Combine(m_Dir, "ttyB")
        End Get
    End Property

    Private Shared Function Frame(ByVal body As String) As String
        Dim s As String = ChrW(2) & body & ChrW(3)
        Dim sum As Integer = 0
        For Each c As Char In s
            sum += AscW(c)
        Next
        ' The checksum is the low byte of the negated sum of all chars from STX to ETX; for
        ' "0001RC,R," the sum is 517, 517 mod 256 = 5, and 256 - 5 = 251 gives "FB".
        Return s & ((-sum) And &HFF).ToString("X2") & ChrW(4)
    End Function

    ' Answers RC with the station identity, EP with a 270-byte block (0..255 as data), "EP..short"
    ' with a cut-off block, and nothing else.
    Private Sub Station()
        Dim buf(4095) As Byte
        Dim pending As String = ""
        ' Any exception ends the thread quietly, which includes failures once Dispose closes the
        ' stream.
        Try
            Do
                ' A request may arrive in pieces or several at once, so bytes collect in pending
                ' until an EOT is seen.
                Dim n As Integer = m_Peer.Read(buf, 0, buf.Length)
                If n <= 0 Then Exit Do
                pending &= Latin1.GetString(buf, 0, n)
                Do While pending.Contains(ChrW(4))
                    Dim req As String = pending.Substring(0, pending.IndexOf(ChrW(4)))
                    pending = pending.Substring(req.Length + 1)
                    ' Skips STX and takes the 9-char header, for example "0001RC,R,"; the reply
                    ' echoes it, and chars 4–5 hold the command code.
                    Dim head As String = req.Substring(1, 9)
                    Dim reply As String = Nothing
                    If head.Substring(4, 2) = "RC" Then
                        reply = Frame(head & "SDM-BASE,SDM-GW3,GW-3")
                    ElseIf head.Substring(4, 2) = "EP" Then
                        If req.Contains("short") Then
                            ' Has no ETX, checksum or EOT, so the client never sees an end and has
                            ' to time out.
                            reply = ChrW(2) & head & "abc"
                        Else
                            Dim block As New StringBuilder
                            For i As Integer = 0 To 255
                                block.Append(ChrW(i))
                            Next
                            ' 1 STX + 9 header + 256 data + ETX + 2 checksum + EOT = 270 bytes,
                            ' the length the binary test asks for.
                            reply = Frame(head & block.ToString())
                        End If
                    End If
                    ' Other codes, such as ZZ, get no reply at all.
                    If reply IsNot Nothing Then
                        Dim b() As Byte = Latin1.GetBytes(reply)
                        m_Peer.Write(b, 0, b.Length)
                        m_Peer.Flush()
                    End If
                Loop
            Loop
        Catch
        End Try
    End Sub

    <Fact>
    Public Sub ChecksumIsTheOneSDMSends()
        Dim l As New Link(PortA)
        ' Both expected values follow the rule used in Frame; the first is the worked example
        ' given there.
        Assert.Equal("FB", l.Sum(ChrW(2) & "0001RC,R," & ChrW(3)))
        Assert.Equal("97", l.Sum(ChrW(2) & "0001RC,R,SDM-BASE,SDM-GW3,GW-3" & ChrW(3)))
        l.Dispose(True)
    End Sub

    <Fact>
    Public Sub TextReplyEndsAtEot()
        Dim l As New Link(PortA)
        Dim ret As String = ""
        ' 0 means the reply ended at EOT; ret holds the whole frame from STX to EOT, and
        ' LastCommand keeps the request as it was sent.
        Assert.Equal(0, l.SendCommand(Frame("0001RC,R,"), ret))
        Assert.Equal(Frame("0001RC,R,SDM-BASE,SDM-GW3,GW-3"), ret)
        Assert.Equal(Frame("0001RC,R,"), l.Last())
        l.Dispose(True)
    End Sub

    <Fact>
    Public Sub SilenceTimesOutAfterCommTimeOut()
        Dim l As New Link(PortA)
        l.SetTimeOut(1)
        Dim ret As String = ""
        Dim t0 As Date = Now
        Assert.Equal(-1, l.SendCommand(Frame("0001ZZ,R,"), ret))
        Dim sec As Double = (Now - t0).TotalSeconds
        ' The range around the 1 s timeout leaves room for scheduling delays.
        Assert.InRange(sec, 0.9, 2.0)
        l.Dispose(True)
    End Sub

    <Fact>
    Public Sub BinaryBlockArrivesByteForByte()
        Dim l As New Link(PortA)
        Dim bin() As Byte = Nothing
        ' Data starts at index 10, after STX and the 9-char header, and index 269 is the EOT.
        Assert.Equal(0, l.SendCommand(Frame("0002EP,R,0003"), bin, 270))
        Assert.Equal(270, bin.Length)
        Assert.Equal(CByte(2), bin(0))
        For i As Integer = 0 To 255
            Assert.Equal(CByte(i), bin(10 + i))
        Next
        Assert.Equal(CByte(4), bin(269))
        ' A cut-off block times out, and its leftovers do not spoil the next reply.
        Assert.Equal(-1, l.SendCommand(Frame("0002EP,R,short"), bin, 270))
        Dim ret As String = ""
        Assert.Equal(0, l.SendCommand(Frame("0001RC,R,"), ret))
        Assert.Equal(Frame("0001RC,R,SDM-BASE,SDM-GW3,GW-3"), ret)
        l.Dispose(True)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            ' Errors are ignored so that the stream is still closed if socat has already exited.
            m_Socat.Kill()
            m_Socat.WaitForExit(2000)
        Catch
        End Try
        Try
            m_Peer.Close()
        Catch
        End Try
    End Sub
End Class
