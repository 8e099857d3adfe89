''' <summary>
''' Header of the history browser's detail view (frmLog) and of the trend window (frmTrend):
''' serial number, station and user, date, sample count and interval or operator, the per-sensor
''' list or the memo, and for printable records the Print and Certificate buttons. frmLog fills
''' the controls and the properties below for the record shown.
''' </summary>
Public Class LogHeader

    ''' <summary>Warning and alarm texts of the seven sensor slots of the record shown.</summary>
    Public Warning(6) As String
    Public Alarm(6) As String

    Private m_LogType As Integer
    Private m_AlarmJudge As String
    Private m_BuzzerJudge As String
    Private m_GeneralJudge As String
    Private m_CalDate As Date
    Private m_CalDatePC As Date
    Private m_Model As String
    Private m_RELNO As Integer
    Private m_SEQNO As Integer
    Private m_SdmUsb As Integer
    Private m_Temperature As String
    Private m_Humidity As String

    ''' <summary>
    ''' The kind of printable record: 0 calibration, 1 bump test, 2 alarm trend, 3 snapshot, 4 leak
    ''' snapshot (as frmLog sets it).
    ''' </summary>
    Public Property LogType() As Integer
        Get
            Return m_LogType
        End Get
        Set(ByVal value As Integer)
            m_LogType = value
        End Set
    End Property

    Public Property AlarmJudge() As String
        Get
            Return m_AlarmJudge
        End Get
        Set(ByVal value As String)
            m_AlarmJudge = value
        End Set
    End Property

    Public Property BuzzerJudge() As String
        Get
            Return m_BuzzerJudge
        End Get
        Set(ByVal value As String)
            m_BuzzerJudge = value
        End Set
    End Property

    Public Property GeneralJudge() As String
        Get
            Return m_GeneralJudge
        End Get
        Set(ByVal value As String)
            m_GeneralJudge = value
        End Set
    End Property

    ''' <summary>Date of the calibration shown (the detector's clock).</summary>
    Public Property CalDate() As Date
        Get
            Return m_CalDate
        End Get
        Set(ByVal value As Date)
            m_CalDate = value
        End Set
    End Property

    ''' <summary>Date of the calibration shown by the PC's clock.</summary>
    Public Property CalDatePC() As Date
        Get
            Return m_CalDatePC
        End Get
        Set(ByVal value As Date)
            m_CalDatePC = value
        End Set
    End Property

    Public Property Model() As String
        Get
            Return m_Model
        End Get
        Set(ByVal value As String)
            m_Model = value
        End Set
    End Property

    ''' <summary>RELNO of the record shown; -1 for a station result.</summary>
    Public Property RELNO() As Integer
        Get
            Return m_RELNO
        End Get
        Set(ByVal value As Integer)
            m_RELNO = value
        End Set
    End Property

    Public Property SEQNO() As Integer
        Get
            Return m_SEQNO
        End Get
        Set(ByVal value As Integer)
            m_SEQNO = value
        End Set
    End Property

    ''' <summary>-1 when the record is a station result (SDMRESULT), 0 for a detector's record.</summary>
    Public Property SdmUsb() As Integer
        Get
            Return m_SdmUsb
        End Get
        Set(ByVal value As Integer)
            m_SdmUsb = value
        End Set
    End Property

    Public Property Temperature() As String
        Get
            Return m_Temperature
        End Get
        Set(ByVal value As String)
            m_Temperature = value
        End Set
    End Property

    Public Property Humidity() As String
        Get
            Return m_Humidity
        End Get
        Set(ByVal value As String)
            m_Humidity = value
        End Set
    End Property

End Class
