Public Class frmSnap

    Private m_LogType As Integer
    Private m_LogID As Integer
    Private m_LogSerialNo As String
    Private m_LogSamID As String
    Private m_LogModel As String
    Private m_LogSamDate As Date

    Public Property LogType() As Integer
        Get
            Return m_LogType
        End Get
        Set(ByVal value As Integer)
            m_LogType = value
        End Set
    End Property

    Public Property LogID() As Integer
        Get
            Return m_LogID
        End Get
        Set(ByVal value As Integer)
            m_LogID = value
        End Set
    End Property

    Public Property LogSerialNo() As String
        Get
            Return m_LogSerialNo
        End Get
        Set(ByVal value As String)
            m_LogSerialNo = value
        End Set
    End Property

    Public Property LogSamID() As String
        Get
            Return m_LogSamID
        End Get
        Set(ByVal value As String)
            m_LogSamID = value
        End Set
    End Property

    Public Property LogModel() As String
        Get
            Return m_LogModel
        End Get
        Set(ByVal value As String)
            m_LogModel = value
        End Set
    End Property

    Public Property LogSamDate() As Date
        Get
            Return m_LogSamDate
        End Get
        Set(ByVal value As Date)
            m_LogSamDate = value
        End Set
    End Property

End Class
