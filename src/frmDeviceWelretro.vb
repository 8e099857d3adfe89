' Partial form class holding per-instance state for a device dialog; the constructors run designer
' initialization, optionally recording an integer id, and the properties expose a stored password
' type and a do-not-execute flag.
Partial Public Class frmDeviceWelretro
    Inherits System.Windows.Forms.Form

    Private m_dev As BaseDevice = Nothing
    Private m_ID As Integer
    Private m_sensorCnt As Integer = 0
    Private m_IsModify As Boolean = False
    Private m_IsModifyComment As Boolean = False
    Private m_OrgMemo As String '元のMemo
    Private m_PasswordType As Integer
    Private m_DoNotExec As Boolean = False
    Private m_DoneFormLoad As Boolean = False
    ''' <summary>
    ''' Visual Basic array bounds are inclusive upper bounds, so this holds 4 by 31 elements
    ''' (indexes 0 to 3 and 0 to 30).
    ''' </summary>
    Friend LIData(3, 30) As Welretro.LIType
    ''' <summary>
    ''' Holds 31 integers, indexes 0 through 30.
    ''' </summary>
    Friend LP_IsobutaneNo(30) As Integer
    Dim m_fmWaiting As frmWaiting
    Private m_dgdRow As Integer
    Private m_dgvSensorOrgStr As Object

    Private mCol As Integer
    Private mRow As Integer
    Private m_nudBeepTime As Single

    Private m_UserIDRead As Boolean
    Private m_StationIDRead As Boolean
    Private m_LIRead As Boolean

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents chkBLEsuspendON As System.Windows.Forms.CheckBox
    Friend WithEvents txtBLEPno As System.Windows.Forms.TextBox
    Friend WithEvents lblBLEPno As System.Windows.Forms.Label
    Friend WithEvents chkAdvertise As System.Windows.Forms.CheckBox
    Friend WithEvents grpBT As System.Windows.Forms.GroupBox

    ''' <summary>
    ''' PasswordType
    ''' </summary>
    Friend Property PasswordType() As mdlCalibrationStation.enumPasswordTypes
        Get
            ' The value is stored as a plain Integer and cast back without a range check, so an
            ' undeclared number comes back as an undefined enum value.
            Return CType(m_PasswordType, mdlCalibrationStation.enumPasswordTypes)
        End Get
        Set(ByVal Value As mdlCalibrationStation.enumPasswordTypes)
            m_PasswordType = Value
        End Set
    End Property

    ''' <summary>
    ''' チャージしても、データ表示だけっていうので使う
    ''' </summary>
    Friend Property DoNotExec() As Boolean
        Get
            Return m_DoNotExec
        End Get
        Set(ByVal Value As Boolean)
            m_DoNotExec = Value
        End Set
    End Property

    Public Sub New(ByVal id As Integer)
        MyBase.New()
        InitializeComponent()
        m_ID = id
    End Sub

    ''' <summary>
    ''' Without an id argument, m_ID keeps its default of 0.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' The container can be Nothing when the designer added no components, so the check
            ' avoids a null reference.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
