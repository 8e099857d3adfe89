Imports DockingE2.General

Partial Public Class SDMBASE
    Inherits BaseCradle

#Region "Return codes"
    ''' <summary>
    ''' Codes of MakeCmdStrAndSendCmdStr: the transport's timeout (-1), then the reply checks in
    ''' order: checksum, NAK, header, and SUB (format, returned without a retry).
    ''' </summary>
    Private Const ERR_SUCCEED As Integer = 0
    Private Const ERR_TIMEOUT As Integer = -1
    Private Const ERR_CHECKSUM As Integer = -2
    Private Const ERR_RESPONSE As Integer = -3
    Private Const ERR_HEADER As Integer = -4
    Private Const ERR_FORMAT As Integer = -5

    Private Const RC_SUCCESS As Integer = 0
    Private Const chrACK As String = ChrW(6)

    Private Enum CMDEXECRESULT As Integer
        SUCCESS = 0
        OTHER_ERR = -9
    End Enum

    ''' <summary>
    ''' Frame terminator and the acknowledge character at reply index 10.
    ''' </summary>
    Private NotInheritable Class CONTROLCODE
        Public Const EOT As String = ChrW(4)
        Public Const ACK As String = ChrW(6)
    End Class

    Private Enum EnumError As Integer
        NO_ERR = 0
    End Enum

    Private Enum mcComStat As Integer
        NORMAL = 0
    End Enum
#End Region

    ''' <summary>
    ''' A station object that opens no port: only a holder until a real station is assigned.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_Model = "SDM-BASE"
        ReDim m_ADValue.Read.Ch(11)
        ReDim m_cz.Gas(11)
    End Sub

    ''' <summary>
    ''' Button and valve state from the last SolenoidStatusRead, e.g. Me(solenoid_sts.Solenoid1)
    ''' is True while inlet 1 is open.
    ''' </summary>
    Default Friend ReadOnly Property Cylinder(ByVal bit As solenoid_sts) As Boolean
        Get
            Return solenoidSts(bit)
        End Get
    End Property

    ''' <summary>
    ''' The station sends a cylinder gas unit padded to four characters in any case; this gives
    ''' the program's spelling (%LEL, ppm, ppb, vol%, %), or the trimmed text when it is none of
    ''' them.
    ''' </summary>
    Private Function UnitCase(ByVal code As String) As String
        Dim s As String = Trim(code)
        For Each u As String In New String() {"%LEL", "ppm", "ppb", "vol%", "%"}
            If String.Compare(s, u, True) = 0 Then Return u
        Next
        Return s
    End Function

End Class
