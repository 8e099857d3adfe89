' Declares the state, controls and construction of a Windows Forms form class whose other members
' live in further partial declarations. Both constructors run the designer-generated
' InitializeComponent first; the parameterized one then copies the caller's arguments into member
' fields. The fields hold several groups of state: where the form was opened from, the serial
' number and model, a StreamReader with page counters for printing, header and column text, fonts,
' the last selected list and tree items, and fixed column indexes for the history list view.
' Dispose releases the designer's component container before handing off to the base form.
Option Strict On
Option Explicit On 
Imports System.IO
Imports System.Drawing.Printing
Imports JRO
Imports DockingE2.mdlCalibrationStation
Imports DockingE2.General

Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

#Region "メンバー変数"

    'class member
    Dim m_whereFrom As enumWhereFrom = frmLog.enumWhereFrom.MAIN
    ''' <summary>
    ''' m_LogType has no initializer, so it stays Nothing until assigned, unlike the serial and
    ''' model strings below, which start empty.
    ''' </summary>
    Dim m_LogType As String
    Dim m_SerialNo As String = ""
    Dim m_Model As String = ""
    ''' <summary>
    ''' Both integers start at 0 until something sets them.
    ''' </summary>
    Dim m_DefaultID As Integer
    Dim m_DefaultSendNo As Integer


    '---------------------------------------------------------------
    'Log Read member
    '---------------------------------------------------------------
    'for printing
    Dim m_SRforPrint As StreamReader
    ''' <summary>
    ''' The page counters start at 0 and are separate from the StreamReader above, so they must be
    ''' reset by whatever starts a new print run.
    ''' </summary>
    Dim m_CountPage As Integer
    Dim m_TotalPage As Integer


    'shared information
    Dim m_HeaderTitle As String = ""
    Dim m_HeaderDateTime As String = ""
    Dim m_LogColName As String = ""
    Dim m_LogColNameTest As String = ""
    Dim m_PrintAttr() As PrintAttr

    'font
    Dim m_fntCalTest As New Font("MS UI Gothic", CSngComma(7), FontStyle.Regular)
    ''' <summary>
    ''' This is kept as a Single because Font constructors take their size as Single, so it can be
    ''' passed without a conversion under Option Strict.
    ''' </summary>
    Dim m_fntNormalSize As Single = 9

    '---------------------------------------------------------------
    'Other 
    '---------------------------------------------------------------
    Dim m_DoNotExec As Boolean = True
    ''' <summary>
    ''' A Short, so any Integer index assigned here needs an explicit narrowing conversion under
    ''' Option Strict.
    ''' </summary>
    Dim m_lastSelectedIndex As Short
    Dim m_lastSelectedListItem As ListViewItem
    Dim m_lastClickListItem As ListViewItem
    Dim m_lastSelectedTree As TreeNode
    Dim m_lastClickTreeNode As TreeNode

    'consts for each column of history listview
    Const LVM_HISTORY_NO_COL As Integer = 0
    ''' <summary>
    ''' These are zero-based column indexes into a list view's items; indexes 6, 7, 9 and 10 have no
    ''' named constant, so reordering columns means checking every constant against the new layout.
    ''' </summary>
    Const LVM_HISTORY_SERIAL_NO_COL As Integer = 1
    Const LVM_HISTORY_STATION_COL As Integer = 2
    Const LVM_HISTORY_USER_COL As Integer = 3
    Const LVM_HISTORY_MODEL_COL As Integer = 4
    Const LVM_HISTORY_LOGDATE_COL As Integer = 5
    Const LVM_HISTORY_EVENT_COL As Integer = 8
    Const LVM_HISTORY_ID_COL As Integer = 11

    'comparer For SORTING
    Dim m_Comp As New General.Comparer

#End Region

#Region "コントロール"

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring the controls WithEvents lets Handles clauses bind to them; they are created and
    ''' wired inside InitializeComponent, so they are Nothing before that call.
    ''' </summary>
    Friend WithEvents chkSerialNo As System.Windows.Forms.CheckBox
    Friend WithEvents chkStationID As System.Windows.Forms.CheckBox
    Friend WithEvents chkUserID As System.Windows.Forms.CheckBox
    Friend WithEvents tvwHistory As System.Windows.Forms.TreeView
    Friend WithEvents ilsHistory As System.Windows.Forms.ImageList
    Friend WithEvents lvwHistory As System.Windows.Forms.ListView
    Friend WithEvents pnlCondition As System.Windows.Forms.Panel
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents pnlRight As System.Windows.Forms.Panel
    Friend WithEvents pnlBase As System.Windows.Forms.Panel
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents pnlDetail As System.Windows.Forms.Panel
    Friend WithEvents lhdHeader As LogHeader
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents btnClipBoard As System.Windows.Forms.Button
    Friend WithEvents pnlButton As System.Windows.Forms.Panel
    Friend WithEvents splListDetail As System.Windows.Forms.Splitter
    Friend WithEvents splLeftRight As System.Windows.Forms.Splitter
    Friend WithEvents lvwPrint As System.Windows.Forms.ListView
    Friend WithEvents chdSerialNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdStationID As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdUserID As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdModel As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdJudge As System.Windows.Forms.ColumnHeader
    Friend WithEvents rdbDate As System.Windows.Forms.RadioButton
    Friend WithEvents grpBase As System.Windows.Forms.GroupBox
    Friend WithEvents rdbType As System.Windows.Forms.RadioButton
    Friend WithEvents btnReport As System.Windows.Forms.Button
    Friend WithEvents lvwPrintTest As System.Windows.Forms.ListView
    Friend WithEvents chdSno As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdStn As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdUser As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdMdl As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdDt As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdJdg As System.Windows.Forms.ColumnHeader
    Friend WithEvents mnuTree As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuList As System.Windows.Forms.ContextMenu
    Friend WithEvents mniDeleteList As System.Windows.Forms.MenuItem
    Friend WithEvents chdBumpItem As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdBumpCh1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdBumpCh2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdBumpCh3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdBumpCh4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdBumpCh5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdBumpCh6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdItem As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdCh1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdCh2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdCh3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdCh4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdCh5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdCh6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents mnuHeader As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents grpSDM6000 As System.Windows.Forms.GroupBox
    Friend WithEvents btnNetwork As System.Windows.Forms.Button
    Friend WithEvents btnImport2 As System.Windows.Forms.Button
    Friend WithEvents mniDeleteTree As System.Windows.Forms.MenuItem

#End Region

#Region "コンストラクター"

    ''' <summary>
    ''' Parameterized Constructor
    ''' </summary>
    ''' <remarks>Parameterized Constructor</remarks>
    ''' <history>Created　9/8/2004 v1.0.2</history>
    Public Sub New(ByVal whereFrom As enumWhereFrom, Optional ByVal serialNo As String = "", Optional ByVal Model As String = "")
        ' The base Form constructor must run before InitializeComponent creates and adds any child
        ' controls.
        MyBase.New()

        'コンポーネント デザイナーのサポートに必要です。
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        'set member for called
        m_whereFrom = whereFrom
        ' These values are stored after InitializeComponent, so nothing that runs during control
        ' creation can see them yet. The optional parameters default to an empty string, so the
        ' fields are empty rather than Nothing unless a caller passes Nothing explicitly.
        m_SerialNo = serialNo
        m_Model = Model


    End Sub

    ''' <summary>
    ''' Default Constructor
    ''' </summary>
    ''' <remarks>Default Constructor</remarks>
    ''' <history>Created　9/8/2004 v1.0.2</history>
    Public Sub New()
        ' This parameterless constructor is what the Windows Forms designer needs; it leaves
        ' m_whereFrom at MAIN and the serial and model fields empty.
        MyBase.New()


        'コンポーネント デザイナーのサポートに必要です。
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call



    End Sub

#End Region

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only on an explicit Dispose call, not during finalization, so managed
        ' components are released only on that path.
        If disposing Then
            ' components stays Nothing when the designer created nothing that needed a container,
            ' so the check avoids a null reference.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs on both paths, letting Form release its handle and child controls
        ' after this class's own cleanup.
        MyBase.Dispose(disposing)
    End Sub

End Class
