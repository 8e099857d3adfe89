' Holds the state and control fields for a device settings form. Its controls span tabs for sensor
' settings, parameter settings, a user option page and gas selection. Both constructors run the
' designer's InitializeComponent, and only the one taking an id also stores that id in m_ID.
' Dispose releases the designer component container before the base form releases itself. Internal
' arrays size per-sensor data for indices 0 to 30, and Boolean flags record memo edits, form load
' completion, whether processing may run, and which header values have been read.
Imports System.Management
Imports System.Runtime.InteropServices
Imports Common
Imports Common.mdlCalibrationStation

Partial Public Class frmDeviceGW3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Device whose settings the form works with; it stays Nothing from construction until
    ''' something assigns it, so any use must allow for Nothing.
    ''' </summary>
    Private m_dev As BaseDevice = Nothing
    ''' <summary>
    ''' Sensor count starts at 0 and can be at most 31, the number of slots in the per-sensor
    ''' arrays.
    ''' </summary>
    Private m_sensorCnt As Integer = 0

    '内部データ
    Friend LIData(3, 30) As Welretro.LIType
    ''' <summary>
    ''' Declared WithEvents, like the other controls here, so event handlers in this class can
    ''' attach to it with Handles clauses.
    ''' </summary>
    Friend WithEvents nudOneTouch As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label16 As System.Windows.Forms.Label
    ''' <summary>
    ''' The upper bound is 30, so valid indices run from 0 to 30; any index of 31 or more raises
    ''' IndexOutOfRangeException.
    ''' </summary>
    Friend LP_IsobutaneNo(30) As Integer '最大31センサー分をサポート

#Region "プロパティ"
    '-----------------------------------------------------------------------------
    ' 機能　：パスワード保護レベル取得プロパティ
    ' 機能説明：が設定しているGW Quartzのパスワード保護を返す
    '　　　　　
    ' 返り値：パスワード保護レベル
    '-----------------------------------------------------------------------------
    Friend Property PasswordType() As mdlCalibrationStation.enumPasswordTypes
        Get
            ' Returns the Integer backing field converted back to the enum type, so any value
            ' stored through the setter comes back unchanged.
            Return m_PasswordType
        End Get
        Set(ByVal value As mdlCalibrationStation.enumPasswordTypes)
            ' Stores the enum's underlying numeric value without validating it against the defined
            ' members.
            m_PasswordType = value
        End Set
    End Property
    ''' <summary>
    ''' Backing field kept as Integer rather than the enum type; it starts at 0 until PasswordType
    ''' is set.
    ''' </summary>
    Private m_PasswordType As Integer
#End Region

#Region "コンストラクタ"
    '-----------------------------------------------------------------------------
    ' 機能　：コンストラクタ
    ' 　　　：カスタムコンストラクタ（コンストラクタのオーバーロード）
    '　
    ' 返り値：なし　
    ' 引数　：[in]id　インスタンスID
    ' 備考　：
    '-----------------------------------------------------------------------------
    Public Sub New(ByVal id As Integer)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化処理を追加します。
        m_ID = id
    End Sub

    '-----------------------------------------------------------------------------
    ' 機能　：コンストラクタ
    ' 　　　：デフォルトコンストラクタ
    '　
    ' 返り値：なし　
    ' 引数　：なし　
    ' 備考　：
    '-----------------------------------------------------------------------------
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化処理を追加します。
    End Sub
#End Region

#Region "デストラクタ"
    ' フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only when disposing is True, that is, when called from
        ' Dispose rather than during finalization.
        If disposing Then
            ' The container is Nothing when the designer created no components that need it, so
            ' the guard avoids a NullReferenceException.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Always runs, whatever disposing is, so the base form still releases its own controls and
        ' window handle.
        MyBase.Dispose(disposing)
    End Sub
#End Region

    Friend WithEvents cmbDestination As System.Windows.Forms.ComboBox
    Friend WithEvents chkWakeuop As System.Windows.Forms.CheckBox
    Friend WithEvents txtWakeup As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label


    Friend WithEvents chkCalgroup As System.Windows.Forms.CheckBox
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
    ''' <summary>
    ''' Designer-owned container that Dispose releases; it can be Nothing.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' WinForms timer whose Tick events run on the UI thread, so a handler can touch the form's
    ''' controls directly.
    ''' </summary>
    Friend WithEvents tmrSave As System.Windows.Forms.Timer
    ''' <summary>
    ''' Set only by the constructor that takes an id; the parameterless constructor leaves it at 0.
    ''' </summary>
    Private m_ID As Integer
    ' メモを編集済みか
    Private m_IsModify As Boolean = False
    ' メモのコメントをクリックしたかどうか
    Private m_IsModifyComment As Boolean = False
    ' メモにあらかじめ設定されている文字列
    Private m_OrgMemo As String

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

    ' 実行中か
    Private m_DoNotExec As Boolean = False
    ' フォームのロードが完了したかのフラグ
    Private m_DoneFormLoad As Boolean = False
    ''' <summary>
    ''' Waiting form reference, Nothing until assigned.
    ''' </summary>
    Private m_fmWaiting As frmWaiting
    ' データグリッドビューの行index
    Private m_dgdRow As Integer
    ' データグリッドビューの編集前の文字列
    Private m_dgvSensorOrgStr As Object
    ''' <summary>
    ''' Grid position fields default to 0, which is also a valid first row or column index, so 0
    ''' alone does not mean unset.
    ''' </summary>
    Private mCol As Integer
    Private mRow As Integer
    ''' <summary>
    ''' Stored as Single, so a value read from a NumericUpDown, which is Decimal, must be converted
    ''' and may lose precision.
    ''' </summary>
    Private m_nudBeepTime As Single
    ''' <summary>
    ''' These three read flags start False on each new form instance and are not reset by anything
    ''' shown here.
    ''' </summary>
    Private m_UserIDRead As Boolean
    Private m_StationIDRead As Boolean
    Private m_LIRead As Boolean


#Region "プロパティ"
    ''' <summary>
    ''' 処理実行可能かのプロパティ
    ''' </summary>
    Friend Property DoNotExec() As Boolean
        Get
            ' Returns the field as is; the flag has no side effects of its own.
            Return m_DoNotExec
        End Get
        Set(ByVal value As Boolean)
            ' Stores the value without validation and raises no event, so other code sees the
            ' change only when it next reads DoNotExec.
            m_DoNotExec = value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Bump limit type is offered as three separate choices, Disable, Enable and None, one radio
    ''' button each.
    ''' </summary>
    Friend WithEvents rdoBumpLimitTypeDisable As System.Windows.Forms.RadioButton
    Friend WithEvents rdoBumpLimitTypeEnable As System.Windows.Forms.RadioButton
    Friend WithEvents rdoBumpLimitTypeNone As System.Windows.Forms.RadioButton
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Numeric settings use NumericUpDown, whose Value is Decimal and is held within the control's
    ''' Minimum and Maximum.
    ''' </summary>
    Friend WithEvents nudCalAfterBump As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents chkCalAfterBump As System.Windows.Forms.CheckBox
    Friend WithEvents nudBumpThreshold As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents nudBumpTime As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents chkBumpRemainder As System.Windows.Forms.CheckBox

    Friend WithEvents chkDispSuppress As System.Windows.Forms.CheckBox
    Friend WithEvents chkNotice As System.Windows.Forms.CheckBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    ''' <summary>
    ''' Notice limit type mirrors the bump limit type with its own Disable, Enable and None buttons.
    ''' </summary>
    Friend WithEvents rdoNoticeLimitTypeDisable As System.Windows.Forms.RadioButton
    Friend WithEvents rdoNoticeLimitTypeEnable As System.Windows.Forms.RadioButton
    Friend WithEvents rdoNoticeLimitTypeNone As System.Windows.Forms.RadioButton
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents nudNoticeInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents grpTWA As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' A1H and TWA are offered as two separate radio button choices.
    ''' </summary>
    Friend WithEvents rdoA1H As System.Windows.Forms.RadioButton
    Friend WithEvents rdoTWA As System.Windows.Forms.RadioButton
    Friend WithEvents pnlHidden As System.Windows.Forms.Panel
    Friend WithEvents txtSPENo As System.Windows.Forms.TextBox
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents chkAlarmFunction As System.Windows.Forms.CheckBox
    Friend WithEvents chkIrDAAnytime As System.Windows.Forms.CheckBox
    Friend WithEvents grpBuzzer As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Buzzer level is chosen between a High and a Low button.
    ''' </summary>
    Friend WithEvents rdoBuzzerHigh As System.Windows.Forms.RadioButton
    Friend WithEvents rdoBuzzerLow As System.Windows.Forms.RadioButton
    Friend WithEvents GasSelect As System.Windows.Forms.TabPage
    Friend WithEvents pnlGasSelectMode As System.Windows.Forms.Panel
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents chkVibration As System.Windows.Forms.CheckBox
    Friend WithEvents chkStealth As System.Windows.Forms.CheckBox
    Friend WithEvents chkDispCalMax As System.Windows.Forms.CheckBox
    Friend WithEvents chkSaveDefault As System.Windows.Forms.CheckBox
    Friend WithEvents pnlNotice As System.Windows.Forms.Panel
    Friend WithEvents pnlCalRemainder As System.Windows.Forms.Panel
    Friend WithEvents pnlCalInterval As System.Windows.Forms.Panel
    Friend WithEvents chkAsAlarmDefault As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Sensor grid; m_dgdRow and m_dgvSensorOrgStr hold a row index and a cell value before
    ''' editing, which is typed Object because a cell value can be of any type or Nothing.
    ''' </summary>
    Friend WithEvents dgvSensor As System.Windows.Forms.DataGridView
    Friend WithEvents btnReadUser As System.Windows.Forms.Button
    Friend WithEvents btnReadStation As System.Windows.Forms.Button
    Friend WithEvents btnResetAlarm As System.Windows.Forms.Button
    Friend WithEvents cmbSensorOnOff As System.Windows.Forms.ComboBox
    Friend WithEvents cmbCalGrp As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Grid column fields are declared with the controls so the designer can build the sensor
    ''' grid's columns.
    ''' </summary>
    Friend WithEvents No As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Station As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents chkLogOverwirte As System.Windows.Forms.CheckBox
    Friend WithEvents chkCalInitialGo As System.Windows.Forms.CheckBox
    Friend WithEvents chkBumpInitialGo As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Battery date picker; its Value is a DateTime, never Nothing.
    ''' </summary>
    Friend WithEvents dtpBattery As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
