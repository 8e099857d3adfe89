Imports System.IO.Ports

''' <summary>
''' A thin wrapper round one System.IO.Ports.SerialPort, used by frmMain.isSDM to probe a port and
''' by BaseCommunication for every station/detector exchange. The port text is Latin-1 (code
''' page 28591), so each received byte 0-255 becomes exactly one character and binary block
''' replies come through unchanged.
''' </summary>
Public Class clsSerial

    Private m_Port As SerialPort

    Public Sub New()
        m_Port = New SerialPort
        m_Port.Encoding = System.Text.Encoding.GetEncoding(28591)
    End Sub

#Region "Settings"
    Public Property PortName As String
        Get
            Return m_Port.PortName
        End Get
        Set(value As String)
            m_Port.PortName = value
        End Set
    End Property

    Public Property BaudRate As Integer
        Get
            Return m_Port.BaudRate
        End Get
        Set(value As Integer)
            m_Port.BaudRate = value
        End Set
    End Property

    Public Property DataBits As Integer
        Get
            Return m_Port.DataBits
        End Get
        Set(value As Integer)
            m_Port.DataBits = value
        End Set
    End Property

    Public Property Parity As Parity
        Get
            Return m_Port.Parity
        End Get
        Set(value As Parity)
            m_Port.Parity = value
        End Set
    End Property

    Public Property StopBits As StopBits
        Get
            Return m_Port.StopBits
        End Get
        Set(value As StopBits)
            m_Port.StopBits = value
        End Set
    End Property
#End Region

#Region "Open / Close"
    ''' <summary>
    ''' Opens the port if it is not open yet. A port that cannot be opened (missing, or still held
    ''' by another handle) is left closed without an exception, so callers retry and test IsOpen.
    ''' </summary>
    Public Sub SerialOpen()
        Try
            If Not m_Port.IsOpen Then
                m_Port.Open()
            End If
        Catch ex As Exception
            Debug.Print(m_Port.PortName & " open: " & ex.Message)
        End Try
    End Sub

    Public ReadOnly Property IsOpen As Boolean
        Get
            Return m_Port.IsOpen
        End Get
    End Property

    Public Sub Close()
        m_Port.Close()
    End Sub
#End Region

#Region "I/O"
    Public Sub DiscardInBuffer()
        m_Port.DiscardInBuffer()
    End Sub

    Public Sub DiscardOutBuffer()
        m_Port.DiscardOutBuffer()
    End Sub

    Public Sub Write(ByVal text As String)
        m_Port.Write(text)
    End Sub

    Public ReadOnly Property BytesToRead As Integer
        Get
            Return m_Port.BytesToRead
        End Get
    End Property

    Public Function ReadExisting() As String
        Return m_Port.ReadExisting()
    End Function

    ''' <summary>
    ''' Reads up to count raw bytes into buffer at offset; returns how many were read.
    ''' </summary>
    Public Function Read(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
        Return m_Port.Read(buffer, offset, count)
    End Function
#End Region

End Class
