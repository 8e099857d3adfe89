Imports System.IO.Ports
Imports DockingE2.General

''' <summary>
''' Serial transport shared by the stations (BaseCradle) and the detectors (BaseDevice). A station
''' owns the port; a detector has no port of its own and talks through Cradle.SendCommand. One
''' SendCommand is one exchange: the caller builds the frame
''' (STX "00" channel command "," sub "," data ETX sum EOT), SendCommand writes it and collects the
''' reply. Header, checksum, status character (NAK/SUB/FF) and the MaxRetry loop are the callers'
''' (MakeCmdStrAndSendCmdStr / SendStrReceiveBin in every station and device class).
''' </summary>
Public MustInherit Class BaseCommunication

    ''' <summary>
    ''' The sensor count of the 04-series form's sensor loop (Welretro reads two sensor slots).
    ''' </summary>
    Public Const MAXSENSER As Integer = 2

    ''' <summary>
    ''' Log-list mode for g_MainForm.WriteLogList: STR is the plain, unindented line.
    ''' </summary>
    Public Enum LOGMark As Short
        STR = 1
    End Enum

    ''' <summary>
    ''' Seconds one SendCommand waits for its reply; the callers set it (g_Setting.TimeOutA)
    ''' before each command.
    ''' </summary>
    Protected Friend m_CommTimeOut As Single

    ''' <summary>
    ''' The last frame SendCommand wrote.
    ''' </summary>
    Protected Friend LastCommand As String

    Private m_Serial As clsSerial
    Private m_PortName As String
    Private ReadOnly m_SendLock As New Object

    Private Const CHR_EOT As Char = ChrW(4)
    Private Const RET_SUCCEED As Integer = 0
    Private Const RET_TIMEOUT As Integer = -1
    Private Const RET_COMERROR As Integer = -9

#Region "constructor"
    ''' <summary>
    ''' No port: detectors (they send through their cradle) and the LAN station.
    ''' </summary>
    Public Sub New()
        m_CommTimeOut = g_Setting.TimeOutA
    End Sub

    ''' <summary>
    ''' Opens pt with the port's default settings.
    ''' </summary>
    Public Sub New(ByVal pt As String)
        m_CommTimeOut = g_Setting.TimeOutA
        m_PortName = pt
        m_Serial = New clsSerial
        m_Serial.PortName = pt
        SerialOpen()
    End Sub

    ''' <summary>
    ''' Opens pt with 8 data bits, one stop bit, the given baud rate and parity ("EVEN", "ODD",
    ''' "NONE", "MARK", "SPACE").
    ''' </summary>
    Public Sub New(ByVal pt As String, ByVal BaudRate As Integer, ByVal parity As String)
        m_CommTimeOut = g_Setting.TimeOutA
        m_PortName = pt
        m_Serial = New clsSerial
        m_Serial.PortName = pt
        m_Serial.BaudRate = BaudRate
        m_Serial.DataBits = 8
        m_Serial.Parity = CType([Enum].Parse(GetType(Parity), parity, True), Parity)
        m_Serial.StopBits = StopBits.One
        SerialOpen()
    End Sub
#End Region

#Region "port"
    ''' <summary>
    ''' The serial port name. A new name takes effect on a closed port.
    ''' </summary>
    Public Property PortName As String
        Get
            Return m_PortName
        End Get
        Set(value As String)
            m_PortName = value
            If Not m_Serial Is Nothing AndAlso Not m_Serial.IsOpen Then
                m_Serial.PortName = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' isSDM has just probed and closed the same port, so opening is retried every 10 ms for up
    ''' to one second, as isSDM does.
    ''' </summary>
    Private Sub SerialOpen()
        Dim endTime As Date = Now.AddSeconds(1)
        Do
            m_Serial.SerialOpen()
            If m_Serial.IsOpen Then Exit Do
            If Now > endTime Then
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, m_PortName & " open failed")
                Exit Do
            End If
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    Public Sub SerialClose()
        Try
            If Not m_Serial Is Nothing AndAlso m_Serial.IsOpen Then
                m_Serial.Close()
            End If
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Public Overridable Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            SerialClose()
        End If
    End Sub
#End Region

#Region "Send Command"
    ''' <summary>
    ''' Checksum of a frame from STX through the first ETX: the two's complement of the character
    ''' sum, low 8 bits, two upper-case hex digits. STX "0001RC,R," ETX gives "FB".
    ''' </summary>
    Protected Friend Function CalculateSum(ByVal frame As String) As String
        Dim sum As Integer = 0
        For Each c As Char In frame
            sum -= AscW(c)
        Next
        Return Hex(sum And &HFF).PadLeft(2, "0"c)
    End Function

    ''' <summary>
    ''' Writes cmdStr and collects the reply text until it ends with EOT.
    ''' Returns 0 with the whole reply in retStr, -1 when m_CommTimeOut seconds pass without the
    ''' EOT (retStr holds what came), -9 when the port fails.
    ''' </summary>
    Public Function SendCommand(ByVal cmdStr As String, ByRef retStr As String) As Integer
        Dim timeLimit As Date
        Dim noTerminator As Boolean = True

        retStr = ""
        SyncLock m_SendLock
            Try
                LastCommand = cmdStr
                ' Bytes left over from an earlier, timed-out reply must not mix into this one.
                m_Serial.DiscardInBuffer()
                m_Serial.Write(cmdStr)
                WriteCommandLog(" > ", ReplaceEscStr(cmdStr))
                timeLimit = Now.AddSeconds(m_CommTimeOut)

                Do
                    If m_Serial.BytesToRead > 0 Then
                        retStr &= m_Serial.ReadExisting()
                        If Strings.Right(retStr, 1) = CHR_EOT Then
                            noTerminator = False
                            Exit Do
                        End If
                    ElseIf Now >= timeLimit Then
                        Exit Do
                    Else
                        Threading.Thread.Sleep(2)
                    End If
                Loop
            Catch ex As Exception
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, m_PortName & " " & ex.Message & vbCrLf & ex.StackTrace)
                Return RET_COMERROR
            End Try
        End SyncLock

        ' "<<" marks a reply that ended without EOT.
        If noTerminator Then
            WriteCommandLog(" << ", ReplaceEscStr(retStr))
            Return RET_TIMEOUT
        End If
        WriteCommandLog(" < ", ReplaceEscStr(retStr))
        Return RET_SUCCEED
    End Function

    ''' <summary>
    ''' Writes cmdStr and reads exactly bytelen raw bytes of reply into retBin (block reads,
    ''' EP,R). Returns 0 when all bytelen bytes came, -1 when m_CommTimeOut seconds pass first,
    ''' -9 when the port fails. The bytes are not checked here.
    ''' </summary>
    Public Function SendCommand(ByVal cmdStr As String, ByRef retBin() As Byte, ByVal bytelen As Integer) As Integer
        Dim timeLimit As Date
        Dim cnt As Integer = 0
        Dim n As Integer

        If retBin Is Nothing OrElse retBin.Length < bytelen Then
            ReDim Preserve retBin(bytelen - 1)
        End If

        SyncLock m_SendLock
            Try
                LastCommand = cmdStr
                m_Serial.DiscardInBuffer()
                m_Serial.Write(cmdStr)
                WriteCommandLog(" > ", ReplaceEscStr(cmdStr))
                timeLimit = Now.AddSeconds(m_CommTimeOut)

                Do While cnt < bytelen
                    n = m_Serial.BytesToRead
                    If n > 0 Then
                        cnt += m_Serial.Read(retBin, cnt, Math.Min(n, bytelen - cnt))
                    ElseIf Now >= timeLimit Then
                        Exit Do
                    Else
                        Threading.Thread.Sleep(2)
                    End If
                Loop
            Catch ex As Exception
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, m_PortName & " " & ex.Message & vbCrLf & ex.StackTrace)
                Return RET_COMERROR
            End Try
        End SyncLock

        If cnt < bytelen Then
            WriteCommandLog(" << ", cnt & "/" & bytelen & " bytes")
            Return RET_TIMEOUT
        End If
        WriteCommandLog(" < ", cnt & " bytes")
        Return RET_SUCCEED
    End Function

    ''' <summary>
    ''' In DEBUG log mode, appends one line to the port's command log of the day
    ''' (log\SDM-PC3&lt;port&gt;Command&lt;yyyyMMdd&gt;.log, the port's file name: COM3, or ttyPC of a
    ''' device path), as isSDM and SendCommandTCP do. Logging failures are ignored.
    ''' </summary>
    Private Sub WriteCommandLog(ByVal mark As String, ByVal text As String)
        Try
            If g_AppLog.Mode <> AppLog.EnumLogMode.DEBUG Then Exit Sub
            Dim logPath As String = StartupDirectory & "\log\SDM-PC3" & System.IO.Path.GetFileName(m_PortName) & "Command" & Format(Now, "s").Substring(0, 10).Replace("-", "") & ".log"
            Dim fs As New System.IO.FileStream(logPath, System.IO.FileMode.Append)
            Dim sw As New System.IO.StreamWriter(fs, System.Text.Encoding.Default)
            sw.WriteLine(Format(Now, "HH:mm:ss.ff") & mark & text)
            sw.Close()
        Catch ex As Exception
        End Try
    End Sub
#End Region

End Class
