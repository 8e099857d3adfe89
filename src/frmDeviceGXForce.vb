' A partial Windows Forms dialog class that holds the editing state for one device record: an
' identifier, modification flags, cached strings, lookup arrays and read-status flags, plus the
' controls placed on its tab pages. Callers either pass an identifier to the constructor or use
' the parameterless constructor, which leaves the identifier at its default of 0. Before showing
' the form, callers can set two properties: PasswordType, kept internally as an Integer, and
' DoNotExec, a plain Boolean flag with no side effects in the shown code.
Partial Public Class frmDeviceGXForce
    Inherits System.Windows.Forms.Form

#Region " Member Variables "
    ''' <summary>
    ''' Starts as Nothing and is assigned nowhere in this part of the class, so any code that uses
    ''' it must first check for Nothing.
    ''' </summary>
    Dim m_dev As BaseDevice = Nothing
    ''' <summary>
    ''' Set only by the constructor that takes an id; after the parameterless constructor it keeps
    ''' the Integer default of 0.
    ''' </summary>
    Private m_ID As Integer
    Private m_IsModify As Boolean = False
    Private m_IsModifyComment As Boolean = False
    Private m_OrgMemo As String
    ''' <summary>
    ''' Backing field for the DoNotExec property; it is False until a caller sets the property.
    ''' </summary>
    Private m_DoNotExec As Boolean = False
    Private m_HcIndex As Integer
    Private m_HcTableStr As String
    Private m_GasTsv As String
    ''' <summary>
    ''' Kept as an Integer rather than the enum type; the PasswordType property converts in both
    ''' directions.
    ''' </summary>
    Private m_PasswordType As Integer
    Private m_DoneFormLoad As Boolean = False
    Private m_IsobutaneNO As String

    Private m_fmWaiting As frmWaiting
    Private m_dgdRow As Integer
    ''' <summary>
    ''' Declared As Object, so it can hold a value of any type, and reading it back needs a cast by
    ''' the caller.
    ''' </summary>
    Private m_dgvSensorOrgStr As Object
    Private mCol As Integer
    Private mRow As Integer

    ''' <summary>
    ''' VB array bounds are inclusive upper bounds, so this is a 4 by 31 array: first index 0 to 3,
    ''' second index 0 to 30, 124 elements in all.
    ''' </summary>
    Friend LIData(3, 30) As GXForce.LIType
    ''' <summary>
    ''' Holds 31 entries, indexes 0 to 30, the same range as the second dimension of LIData.
    ''' </summary>
    Friend LP_IsobutaneNo(30) As Integer
    Private m_nudBeepTime As Single

    ''' <summary>
    ''' These three read flags start as False because Booleans default to False.
    ''' </summary>
    Private m_UserIDRead As Boolean
    Private m_StationIDRead As Boolean
    Private m_LIRead As Boolean

#End Region

    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtSUBROM As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents pnlLeak As System.Windows.Forms.Panel
    Friend WithEvents tabInstrument As System.Windows.Forms.TabControl
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents lblCalInterval As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tpgSensorSetting As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtRomNo As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents nudSamInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudCalInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents tpgParameterSetting As System.Windows.Forms.TabPage
    Friend WithEvents btnViewLogs As System.Windows.Forms.Button
    Friend WithEvents txtHeaderUserID As System.Windows.Forms.TextBox
    Friend WithEvents txtHeaderDateTime As System.Windows.Forms.TextBox
    Friend WithEvents txtSerialNo As System.Windows.Forms.TextBox
    Friend WithEvents txtHeaderModel As System.Windows.Forms.TextBox
    Friend WithEvents txtHeaderSerialNo As System.Windows.Forms.TextBox
    Friend WithEvents txtHeaderStationID As System.Windows.Forms.TextBox
    Friend WithEvents txtHeaderLoadDate As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtHeaderSNO As System.Windows.Forms.TextBox
    Friend WithEvents tmrSave As System.Windows.Forms.Timer
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents txtOperator As System.Windows.Forms.TextBox
    Friend WithEvents txtMemo As System.Windows.Forms.TextBox
    Friend WithEvents pnlParameterSetting2 As System.Windows.Forms.Panel
    Friend WithEvents pnlParameterSetting1 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents pnlROM As System.Windows.Forms.Panel
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents txtCradleRomNo As System.Windows.Forms.TextBox
    Friend WithEvents txtSUM As System.Windows.Forms.TextBox
    Friend WithEvents txtCradleSUM As System.Windows.Forms.TextBox
    Friend WithEvents lblSpaceCount As System.Windows.Forms.Label
    Friend WithEvents tabOption As System.Windows.Forms.TabControl
    Friend WithEvents User2 As System.Windows.Forms.TabPage
    Friend WithEvents pnlUserMode2 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents rdoBumpLimitTypeDisable As System.Windows.Forms.RadioButton
    Friend WithEvents rdoBumpLimitTypeEnable As System.Windows.Forms.RadioButton
    Friend WithEvents rdoBumpLimitTypeNone As System.Windows.Forms.RadioButton
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents nudCalAfterBump As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents chkCalAfterBump As System.Windows.Forms.CheckBox
    Friend WithEvents nudBumpThreshold As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents nudBumpTime As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents chkBumpRemainder As System.Windows.Forms.CheckBox
    Friend WithEvents nudBumpInterval As System.Windows.Forms.NumericUpDown


#Region " Constructor "
    ''' <summary>
    ''' InitializeComponent runs before the id is stored, so the controls exist by the time the form
    ''' holds its identifier.
    ''' </summary>
    Public Sub New(ByVal id As Integer)
        Call InitializeComponent()

        'ID
        m_ID = id

    End Sub

    ''' <summary>
    ''' Builds the same controls as the other constructor but leaves m_ID at 0, so code that looks
    ''' up a record by m_ID gets 0 from this path.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub


#End Region


#Region " Property "
    ''' <summary>
    ''' The getter casts the stored Integer with CType, which does not check whether the value is a
    ''' defined enum member, so any Integer that was stored comes back as is. The setter widens the
    ''' enum value to Integer.
    ''' </summary>
    Friend Property PasswordType() As enumPasswordTypes
        Get
            Return CType(m_PasswordType, enumPasswordTypes)
        End Get
        Set(ByVal Value As enumPasswordTypes)
            m_PasswordType = Value
        End Set
    End Property

    ''' <summary>
    ''' Plain get and set over m_DoNotExec; setting it raises no event and changes no other state.
    ''' </summary>
    Friend Property DoNotExec() As Boolean
        Get
            Return m_DoNotExec
        End Get
        Set(ByVal Value As Boolean)
            m_DoNotExec = Value
        End Set
    End Property
#End Region


End Class
