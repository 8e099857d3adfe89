' Declares the main window form: its Windows Forms controls, the private state its handlers share,
' its constructor and its disposal. Construction runs the base Form constructor, then
' InitializeComponent creates the controls. The controls are declared WithEvents so handler
' methods can attach to them with Handles clauses. Disposal frees the components container before
' handing off to the base form. The fields hold byte buffers, threads, print paging values,
' selection lists and flags that persist across events for the life of the form.
Option Explicit On 

Imports System.IO
Imports System.Threading
Imports System.Data.Oledb
Imports DockingE2.Config
Imports DockingE2.Connector
Imports DockingE2.General
Imports System.Management

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only an explicit Dispose call (disposing True) releases the component container. On the
        ' finalizer path, other managed objects may already be finalized, so they are left alone.
        If disposing Then
            ' components stays Nothing when the designer created no container-held components, so
            ' it is checked before Dispose is called on it.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs on both paths and regardless of whether components was Nothing, so
        ' the form's own window resources are always released.
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Container for designer-created components; one Dispose call on it frees everything
    ''' registered in it together.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control field is Nothing until InitializeComponent assigns it. Code touching these
    ''' controls must therefore run after the constructor's call to InitializeComponent.
    ''' </summary>
    Friend WithEvents lvwDevice As System.Windows.Forms.ListView
    Friend WithEvents ilsDeviceLarge As System.Windows.Forms.ImageList
    Friend WithEvents ilsDeviceSmall As System.Windows.Forms.ImageList
    Friend WithEvents chdSerialNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdDateTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents tmrStatusTime As System.Windows.Forms.Timer
    Friend WithEvents lstLog As System.Windows.Forms.ListBox
    Friend WithEvents btnCalibration As System.Windows.Forms.Button
    Friend WithEvents btnBump As System.Windows.Forms.Button
    Friend WithEvents chdCalInterval As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdSamInterval As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdCalLimitDisp As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdCalLimitType As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdLoadDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblDateTime As System.Windows.Forms.Label
    Friend WithEvents chdStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents lblSolenoid1 As System.Windows.Forms.Label
    Friend WithEvents lblSolenoid2 As System.Windows.Forms.Label
    Friend WithEvents lblSolenoid3 As System.Windows.Forms.Label
    Friend WithEvents btnViewLogs As System.Windows.Forms.Button
    Friend WithEvents btnConfig As System.Windows.Forms.Button
    Friend WithEvents chdStationID As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdUserID As System.Windows.Forms.ColumnHeader
    Friend WithEvents rdoLargeIcon As System.Windows.Forms.RadioButton
    Friend WithEvents rdoDetails As System.Windows.Forms.RadioButton
    Friend WithEvents chdNextCalDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlStatus As System.Windows.Forms.Panel
    Friend WithEvents pnlComSignal As System.Windows.Forms.Panel
    Friend WithEvents pnlSolenoidSignal As System.Windows.Forms.Panel
    Friend WithEvents pnlCommand As System.Windows.Forms.Panel
    Friend WithEvents pnlListType As System.Windows.Forms.Panel
    Friend WithEvents chkConnectedDevice As System.Windows.Forms.CheckBox
    Friend WithEvents mniOpen As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMain As System.Windows.Forms.ContextMenu
    Friend WithEvents chdCOMM As System.Windows.Forms.ColumnHeader
    Friend WithEvents ttpMain As System.Windows.Forms.ToolTip
    Friend WithEvents mniEdit As System.Windows.Forms.MenuItem
    Friend WithEvents chdNextTestDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnClipBoard As System.Windows.Forms.Button
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents pnlBase As System.Windows.Forms.Panel
    Friend WithEvents mnuLogList As System.Windows.Forms.ContextMenu
    Friend WithEvents mniAutoScroll As System.Windows.Forms.MenuItem
    Friend WithEvents chdItem As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents chdAlarmLatching As System.Windows.Forms.ColumnHeader
    Friend WithEvents mniDownload As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents mniPowerOff As System.Windows.Forms.MenuItem
    Friend WithEvents mniClearLogs As System.Windows.Forms.MenuItem
    Friend WithEvents sigSolenoid1 As DockingE2.Signal
    Friend WithEvents sigPort As DockingE2.Signal
    Friend WithEvents sigSolenoid2 As DockingE2.Signal
    Friend WithEvents sigSolenoid3 As DockingE2.Signal
    Friend WithEvents chdCradleSno As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnCylinders As System.Windows.Forms.Button
    Friend WithEvents sigSolenoid4 As DockingE2.Signal
    Friend WithEvents lblSolenoid4 As System.Windows.Forms.Label
    Friend WithEvents btnAlarmCheck As System.Windows.Forms.Button
    Friend WithEvents mniSDMOpen As System.Windows.Forms.MenuItem
    Friend WithEvents mniReload As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents pnlbottom As System.Windows.Forms.Panel
    Friend WithEvents mniSDMPowerOff As System.Windows.Forms.MenuItem
    Friend WithEvents chdModel As System.Windows.Forms.ColumnHeader

#End Region

#Region "변수선언"

    ''' <summary>
    ''' A compile-time constant, so every use sees the value 1 and it cannot change at run time.
    ''' </summary>
    Private Const EEROM_CHECK_TIMEOUT As Integer = 1
    Private RecStr As String
    Private ResStr As String
    ''' <summary>
    ''' Both byte arrays start as Nothing and must be given a size or assigned before any element is
    ''' read or written.
    ''' </summary>
    Private SendBuf() As Byte
    Private RecvBuf() As Byte
    ''' <summary>
    ''' The two flags start differently: this one starts True, while m_EnableComCheck has no
    ''' initializer and so starts False.
    ''' </summary>
    Private m_EnableAutoProcess As Boolean = True
    ''' <summary>
    ''' #12/31/9999# is midnight on the last calendar day a Date can hold. It compares later than
    ''' any current clock time until another value is stored.
    ''' </summary>
    Private m_AutoProcessTime As Date = #12/31/9999#
    Private m_LockBGProcess As String = "LockBGProcess"
    Private m_LockRefresh As String = "LockRefresh"
    ''' <summary>
    ''' Both thread fields start as Nothing; no thread object exists until one is created and
    ''' assigned.
    ''' </summary>
    Private m_COMCheckThread As Thread
    Private m_PollingThreadCommand As String
    Private m_CommandThread As Thread
    Private m_SRforPrint As StreamReader
    Private m_CountPage As Integer
    Private m_TotalPage As Integer
    Private m_HeaderTitle As String = ""
    Private m_HeaderDateTime As String = ""
    Private m_LogColName As String = ""
    ''' <summary>
    ''' Starts as Nothing, so there are no PrintAttr entries until an array is assigned.
    ''' </summary>
    Private m_PrintAttr() As PrintAttr
    Private m_Comp As Comparer
    ''' <summary>
    ''' Has no initializer, so it starts at the EnumStatus value zero.
    ''' </summary>
    Private m_Status As EnumStatus
    ''' <summary>
    ''' Both lists are created along with the form, so they are empty rather than Nothing before
    ''' their first use.
    ''' </summary>
    Private m_selectedDeviceIDAry As New ArrayList
    Private m_selectedModelAry As New ArrayList
    Private m_EnableComCheck As Boolean
#End Region

    Public Sub New()
        ' The base Form constructor runs first so the form exists before InitializeComponent adds
        ' its controls.
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

End Class
