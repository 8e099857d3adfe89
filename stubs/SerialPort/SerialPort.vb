' Stand-in for System.IO.Ports.SerialPort (compiled into the program): Mono's SerialPort
' cannot open a pseudo-terminal (its Open() does termios/modem ioctls that a pty refuses). This class
' opens the port name as a file path (the pty made by socat for the station stand-in, stubs/Station)
' and reads/writes it as a FileStream, no ioctl; the line settings are only kept. Only the members
' clsSerial uses. Parity/StopBits are the framework's enums from System.dll.
' A background thread per pty path reads incoming bytes into a buffer (for BytesToRead); it lives as
' long as the pty, so a closed port's blocked read never steals bytes from the next one opened.
Imports System.IO
Imports System.Text
Imports System.Threading

Namespace Global.System.IO.Ports

    Public Class SerialPort
        Implements IDisposable

        Private m_PortName As String = "COM1"
        Private m_BaudRate As Integer = 9600
        Private m_DataBits As Integer = 8
        Private m_Parity As Parity = Parity.None
        Private m_StopBits As StopBits = StopBits.One
        Private m_Encoding As Encoding = Encoding.ASCII
        Private m_Writer As FileStream
        Private m_Reader As PtyReader

        Public Sub New()
        End Sub

        Public Property PortName As String
            Get
                Return m_PortName
            End Get
            Set(value As String)
                If IsOpen Then Throw New InvalidOperationException("The port is already open.")
                m_PortName = value
            End Set
        End Property

        Public Property BaudRate As Integer
            Get
                Return m_BaudRate
            End Get
            Set(value As Integer)
                m_BaudRate = value
            End Set
        End Property

        Public Property DataBits As Integer
            Get
                Return m_DataBits
            End Get
            Set(value As Integer)
                m_DataBits = value
            End Set
        End Property

        Public Property Parity As Parity
            Get
                Return m_Parity
            End Get
            Set(value As Parity)
                m_Parity = value
            End Set
        End Property

        Public Property StopBits As StopBits
            Get
                Return m_StopBits
            End Get
            Set(value As StopBits)
                m_StopBits = value
            End Set
        End Property

        Public Property Encoding As Encoding
            Get
                Return m_Encoding
            End Get
            Set(value As Encoding)
                m_Encoding = value
            End Set
        End Property

        Public ReadOnly Property IsOpen As Boolean
            Get
                Return m_Writer IsNot Nothing AndAlso m_Reader IsNot Nothing AndAlso m_Reader.Alive
            End Get
        End Property

        ' Opens the pty path for writing and attaches to its reader. A missing path throws
        ' (FileNotFoundException / IOException), as a missing COM port does.
        Public Sub Open()
            If IsOpen Then Throw New InvalidOperationException("The port is already open.")
            Dim reader As PtyReader = PtyReader.Attach(m_PortName)
            Try
                m_Writer = New FileStream(m_PortName, FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
            Catch
                reader.Detach()
                Throw
            End Try
            m_Reader = reader
        End Sub

        Public Sub Close()
            If m_Reader IsNot Nothing Then m_Reader.Detach()
            m_Reader = Nothing
            If m_Writer IsNot Nothing Then
                Try
                    m_Writer.Close()
                Catch
                End Try
            End If
            m_Writer = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        Public Sub DiscardInBuffer()
            CheckOpen()
            m_Reader.Discard()
        End Sub

        ' Writes go straight to the pty, so there is never anything waiting to be discarded.
        Public Sub DiscardOutBuffer()
            CheckOpen()
        End Sub

        Public Sub Write(ByVal text As String)
            CheckOpen()
            Dim b() As Byte = m_Encoding.GetBytes(text)
            m_Writer.Write(b, 0, b.Length)
            m_Writer.Flush()
        End Sub

        Public ReadOnly Property BytesToRead As Integer
            Get
                CheckOpen()
                Return m_Reader.Count
            End Get
        End Property

        Public Function ReadExisting() As String
            CheckOpen()
            Dim b() As Byte = m_Reader.Take(Integer.MaxValue)
            Return m_Encoding.GetString(b)
        End Function

        ' Like SerialPort.Read: waits for at least one byte (ReadTimeout is infinite by default).
        Public Function Read(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
            CheckOpen()
            Do While m_Reader.Count = 0
                If Not m_Reader.Alive Then Throw New IOException("The port is gone.")
                Thread.Sleep(1)
            Loop
            Dim b() As Byte = m_Reader.Take(count)
            Array.Copy(b, 0, buffer, offset, b.Length)
            Return b.Length
        End Function

        Private Sub CheckOpen()
            If Not IsOpen Then Throw New InvalidOperationException("The port is closed.")
        End Sub

        ' One reading thread per pty path for the life of the pty. Bytes that arrive while no
        ' SerialPort has the path open are dropped, as on a closed port.
        Private Class PtyReader
            Private Shared s_Readers As New Dictionary(Of String, PtyReader)

            Private m_Path As String
            Private m_Stream As FileStream
            Private m_Buffer As New List(Of Byte)
            Private m_Users As Integer
            Private m_Alive As Boolean = True

            Public Shared Function Attach(ByVal path As String) As PtyReader
                SyncLock s_Readers
                    Dim r As PtyReader = Nothing
                    If Not s_Readers.TryGetValue(path, r) OrElse Not r.Alive Then
                        r = New PtyReader(path)
                        s_Readers(path) = r
                    End If
                    SyncLock r.m_Buffer
                        r.m_Users += 1
                        r.m_Buffer.Clear()
                    End SyncLock
                    Return r
                End SyncLock
            End Function

            Private Sub New(ByVal path As String)
                m_Path = path
                m_Stream = New FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
                Dim t As New Thread(AddressOf ReadLoop)
                t.IsBackground = True
                t.Name = "pty " & path
                t.Start()
            End Sub

            Public ReadOnly Property Alive As Boolean
                Get
                    Return m_Alive
                End Get
            End Property

            Public Sub Detach()
                SyncLock m_Buffer
                    m_Users -= 1
                    If m_Users = 0 Then m_Buffer.Clear()
                End SyncLock
            End Sub

            Public ReadOnly Property Count As Integer
                Get
                    SyncLock m_Buffer
                        Return m_Buffer.Count
                    End SyncLock
                End Get
            End Property

            Public Sub Discard()
                SyncLock m_Buffer
                    m_Buffer.Clear()
                End SyncLock
            End Sub

            Public Function Take(ByVal max As Integer) As Byte()
                SyncLock m_Buffer
                    Dim n As Integer = Math.Min(max, m_Buffer.Count)
                    Dim b() As Byte = m_Buffer.GetRange(0, n).ToArray()
                    m_Buffer.RemoveRange(0, n)
                    Return b
                End SyncLock
            End Function

            Private Sub ReadLoop()
                Dim b(4095) As Byte
                Try
                    Do
                        Dim n As Integer = m_Stream.Read(b, 0, b.Length)
                        If n <= 0 Then Exit Do
                        SyncLock m_Buffer
                            If m_Users > 0 Then
                                For i As Integer = 0 To n - 1
                                    m_Buffer.Add(b(i))
                                Next
                            End If
                        End SyncLock
                    Loop
                Catch
                End Try
                ' The pty has gone (the stand-in stopped): the port is closed for good.
                m_Alive = False
                SyncLock s_Readers
                    If s_Readers.ContainsKey(m_Path) AndAlso s_Readers(m_Path) Is Me Then s_Readers.Remove(m_Path)
                End SyncLock
                Try
                    m_Stream.Close()
                Catch
                End Try
            End Sub
        End Class

    End Class

End Namespace
