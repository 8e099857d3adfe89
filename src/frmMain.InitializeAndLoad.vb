Imports DockingE2.General
Imports System.Threading

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.btnConfig = New System.Windows.Forms.Button()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnViewLogs = New System.Windows.Forms.Button()
        Me.lvwDevice = New System.Windows.Forms.ListView()
        Me.chdItem = New System.Windows.Forms.ColumnHeader()
        Me.chdCradleSno = New System.Windows.Forms.ColumnHeader()
        Me.chdSerialNo = New System.Windows.Forms.ColumnHeader()
        Me.chdCOMM = New System.Windows.Forms.ColumnHeader()
        Me.chdModel = New System.Windows.Forms.ColumnHeader()
        Me.chdStatus = New System.Windows.Forms.ColumnHeader()
        Me.chdStationID = New System.Windows.Forms.ColumnHeader()
        Me.chdUserID = New System.Windows.Forms.ColumnHeader()
        Me.chdNextTestDate = New System.Windows.Forms.ColumnHeader()
        Me.chdNextCalDate = New System.Windows.Forms.ColumnHeader()
        Me.chdAlarmLatching = New System.Windows.Forms.ColumnHeader()
        Me.chdSamInterval = New System.Windows.Forms.ColumnHeader()
        Me.chdCalInterval = New System.Windows.Forms.ColumnHeader()
        Me.chdCalLimitDisp = New System.Windows.Forms.ColumnHeader()
        Me.chdCalLimitType = New System.Windows.Forms.ColumnHeader()
        Me.chdDateTime = New System.Windows.Forms.ColumnHeader()
        Me.chdLoadDate = New System.Windows.Forms.ColumnHeader()
        Me.mnuMain = New System.Windows.Forms.ContextMenu()
        Me.mniOpen = New System.Windows.Forms.MenuItem()
        Me.mniEdit = New System.Windows.Forms.MenuItem()
        Me.mniReload = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.mniSDMOpen = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.mniDownload = New System.Windows.Forms.MenuItem()
        Me.mniClearLogs = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.mniPowerOff = New System.Windows.Forms.MenuItem()
        Me.mniSDMPowerOff = New System.Windows.Forms.MenuItem()
        Me.ilsDeviceLarge = New System.Windows.Forms.ImageList(Me.components)
        Me.ilsDeviceSmall = New System.Windows.Forms.ImageList(Me.components)
        Me.tmrStatusTime = New System.Windows.Forms.Timer(Me.components)
        Me.pnlCommand = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnBump = New System.Windows.Forms.Button()
        Me.btnAlarmCheck = New System.Windows.Forms.Button()
        Me.btnCalibration = New System.Windows.Forms.Button()
        Me.lstLog = New System.Windows.Forms.ListBox()
        Me.mnuLogList = New System.Windows.Forms.ContextMenu()
        Me.mniAutoScroll = New System.Windows.Forms.MenuItem()
        Me.pnlStatus = New System.Windows.Forms.Panel()
        Me.pnlSolenoidSignal = New System.Windows.Forms.Panel()
        Me.sigSolenoid4 = New Signal()
        Me.sigSolenoid3 = New Signal()
        Me.sigSolenoid2 = New Signal()
        Me.sigSolenoid1 = New Signal()
        Me.lblSolenoid1 = New System.Windows.Forms.Label()
        Me.lblSolenoid2 = New System.Windows.Forms.Label()
        Me.lblSolenoid4 = New System.Windows.Forms.Label()
        Me.lblSolenoid3 = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.pnlComSignal = New System.Windows.Forms.Panel()
        Me.sigPort = New Signal()
        Me.lblPort = New System.Windows.Forms.Label()
        Me.lblDateTime = New System.Windows.Forms.Label()
        Me.pnlListType = New System.Windows.Forms.Panel()
        Me.rdoLargeIcon = New System.Windows.Forms.RadioButton()
        Me.rdoDetails = New System.Windows.Forms.RadioButton()
        Me.chkConnectedDevice = New System.Windows.Forms.CheckBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnClipBoard = New System.Windows.Forms.Button()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.pnlBase = New System.Windows.Forms.Panel()
        Me.pnlbottom = New System.Windows.Forms.Panel()
        Me.ttpMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnCylinders = New System.Windows.Forms.Button()
        Me.pnlCommand.SuspendLayout()
        Me.pnlStatus.SuspendLayout()
        Me.pnlSolenoidSignal.SuspendLayout()
        Me.pnlComSignal.SuspendLayout()
        Me.pnlListType.SuspendLayout()
        Me.pnlBase.SuspendLayout()
        Me.pnlbottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnConfig
        '
        resources.ApplyResources(Me.btnConfig, "btnConfig")
        Me.btnConfig.Name = "btnConfig"
        '
        'btnExit
        '
        resources.ApplyResources(Me.btnExit, "btnExit")
        Me.btnExit.Name = "btnExit"
        '
        'btnViewLogs
        '
        resources.ApplyResources(Me.btnViewLogs, "btnViewLogs")
        Me.btnViewLogs.Name = "btnViewLogs"
        '
        'lvwDevice
        '
        resources.ApplyResources(Me.lvwDevice, "lvwDevice")
        Me.lvwDevice.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdItem, Me.chdCradleSno, Me.chdSerialNo, Me.chdCOMM, Me.chdModel, Me.chdStatus, Me.chdStationID, Me.chdUserID, Me.chdNextTestDate, Me.chdNextCalDate, Me.chdAlarmLatching, Me.chdSamInterval, Me.chdCalInterval, Me.chdCalLimitDisp, Me.chdCalLimitType, Me.chdDateTime, Me.chdLoadDate})
        Me.lvwDevice.ContextMenu = Me.mnuMain
        Me.lvwDevice.FullRowSelect = True
        Me.lvwDevice.GridLines = True
        Me.lvwDevice.HideSelection = False
        Me.lvwDevice.LargeImageList = Me.ilsDeviceLarge
        Me.lvwDevice.Name = "lvwDevice"
        Me.lvwDevice.SmallImageList = Me.ilsDeviceSmall
        Me.lvwDevice.UseCompatibleStateImageBehavior = False
        '
        'chdItem
        '
        resources.ApplyResources(Me.chdItem, "chdItem")
        '
        'chdCradleSno
        '
        resources.ApplyResources(Me.chdCradleSno, "chdCradleSno")
        '
        'chdSerialNo
        '
        resources.ApplyResources(Me.chdSerialNo, "chdSerialNo")
        '
        'chdCOMM
        '
        resources.ApplyResources(Me.chdCOMM, "chdCOMM")
        '
        'chdModel
        '
        resources.ApplyResources(Me.chdModel, "chdModel")
        '
        'chdStatus
        '
        resources.ApplyResources(Me.chdStatus, "chdStatus")
        '
        'chdStationID
        '
        resources.ApplyResources(Me.chdStationID, "chdStationID")
        '
        'chdUserID
        '
        resources.ApplyResources(Me.chdUserID, "chdUserID")
        '
        'chdNextTestDate
        '
        resources.ApplyResources(Me.chdNextTestDate, "chdNextTestDate")
        '
        'chdNextCalDate
        '
        resources.ApplyResources(Me.chdNextCalDate, "chdNextCalDate")
        '
        'chdAlarmLatching
        '
        resources.ApplyResources(Me.chdAlarmLatching, "chdAlarmLatching")
        '
        'chdSamInterval
        '
        resources.ApplyResources(Me.chdSamInterval, "chdSamInterval")
        '
        'chdCalInterval
        '
        resources.ApplyResources(Me.chdCalInterval, "chdCalInterval")
        '
        'chdCalLimitDisp
        '
        resources.ApplyResources(Me.chdCalLimitDisp, "chdCalLimitDisp")
        '
        'chdCalLimitType
        '
        resources.ApplyResources(Me.chdCalLimitType, "chdCalLimitType")
        '
        'chdDateTime
        '
        resources.ApplyResources(Me.chdDateTime, "chdDateTime")
        '
        'chdLoadDate
        '
        resources.ApplyResources(Me.chdLoadDate, "chdLoadDate")
        '
        'mnuMain
        '
        Me.mnuMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mniOpen, Me.mniEdit, Me.mniReload, Me.MenuItem5, Me.mniSDMOpen, Me.MenuItem1, Me.mniDownload, Me.mniClearLogs, Me.MenuItem2, Me.mniPowerOff, Me.mniSDMPowerOff})
        '
        'mniOpen
        '
        Me.mniOpen.Index = 0
        resources.ApplyResources(Me.mniOpen, "mniOpen")
        '
        'mniEdit
        '
        Me.mniEdit.Index = 1
        resources.ApplyResources(Me.mniEdit, "mniEdit")
        '
        'mniReload
        '
        Me.mniReload.Index = 2
        resources.ApplyResources(Me.mniReload, "mniReload")
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 3
        resources.ApplyResources(Me.MenuItem5, "MenuItem5")
        '
        'mniSDMOpen
        '
        Me.mniSDMOpen.Index = 4
        resources.ApplyResources(Me.mniSDMOpen, "mniSDMOpen")
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 5
        resources.ApplyResources(Me.MenuItem1, "MenuItem1")
        '
        'mniDownload
        '
        Me.mniDownload.Index = 6
        resources.ApplyResources(Me.mniDownload, "mniDownload")
        '
        'mniClearLogs
        '
        Me.mniClearLogs.Index = 7
        resources.ApplyResources(Me.mniClearLogs, "mniClearLogs")
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 8
        resources.ApplyResources(Me.MenuItem2, "MenuItem2")
        '
        'mniPowerOff
        '
        Me.mniPowerOff.Index = 9
        resources.ApplyResources(Me.mniPowerOff, "mniPowerOff")
        '
        'mniSDMPowerOff
        '
        Me.mniSDMPowerOff.Index = 10
        resources.ApplyResources(Me.mniSDMPowerOff, "mniSDMPowerOff")
        '
        'ilsDeviceLarge
        '
        Me.ilsDeviceLarge.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        resources.ApplyResources(Me.ilsDeviceLarge, "ilsDeviceLarge")
        Me.ilsDeviceLarge.TransparentColor = System.Drawing.Color.Transparent
        '
        'ilsDeviceSmall
        '
        Me.ilsDeviceSmall.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        resources.ApplyResources(Me.ilsDeviceSmall, "ilsDeviceSmall")
        Me.ilsDeviceSmall.TransparentColor = System.Drawing.Color.Transparent
        '
        'tmrStatusTime
        '
        Me.tmrStatusTime.Interval = 1000
        '
        'pnlCommand
        '
        Me.pnlCommand.BackColor = System.Drawing.SystemColors.Control
        Me.pnlCommand.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlCommand.Controls.Add(Me.btnCancel)
        Me.pnlCommand.Controls.Add(Me.btnBump)
        Me.pnlCommand.Controls.Add(Me.btnAlarmCheck)
        Me.pnlCommand.Controls.Add(Me.btnCalibration)
        resources.ApplyResources(Me.pnlCommand, "pnlCommand")
        Me.pnlCommand.Name = "pnlCommand"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        '
        'btnBump
        '
        resources.ApplyResources(Me.btnBump, "btnBump")
        Me.btnBump.Name = "btnBump"
        '
        'btnAlarmCheck
        '
        resources.ApplyResources(Me.btnAlarmCheck, "btnAlarmCheck")
        Me.btnAlarmCheck.Name = "btnAlarmCheck"
        '
        'btnCalibration
        '
        resources.ApplyResources(Me.btnCalibration, "btnCalibration")
        Me.btnCalibration.Name = "btnCalibration"
        '
        'lstLog
        '
        Me.lstLog.ContextMenu = Me.mnuLogList
        resources.ApplyResources(Me.lstLog, "lstLog")
        Me.lstLog.Name = "lstLog"
        '
        'mnuLogList
        '
        Me.mnuLogList.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mniAutoScroll})
        '
        'mniAutoScroll
        '
        Me.mniAutoScroll.Checked = True
        Me.mniAutoScroll.Index = 0
        resources.ApplyResources(Me.mniAutoScroll, "mniAutoScroll")
        '
        'pnlStatus
        '
        Me.pnlStatus.Controls.Add(Me.pnlSolenoidSignal)
        Me.pnlStatus.Controls.Add(Me.lblStatus)
        Me.pnlStatus.Controls.Add(Me.pnlComSignal)
        Me.pnlStatus.Controls.Add(Me.lblDateTime)
        resources.ApplyResources(Me.pnlStatus, "pnlStatus")
        Me.pnlStatus.Name = "pnlStatus"
        '
        'pnlSolenoidSignal
        '
        resources.ApplyResources(Me.pnlSolenoidSignal, "pnlSolenoidSignal")
        Me.pnlSolenoidSignal.Controls.Add(Me.sigSolenoid4)
        Me.pnlSolenoidSignal.Controls.Add(Me.sigSolenoid3)
        Me.pnlSolenoidSignal.Controls.Add(Me.sigSolenoid2)
        Me.pnlSolenoidSignal.Controls.Add(Me.sigSolenoid1)
        Me.pnlSolenoidSignal.Controls.Add(Me.lblSolenoid1)
        Me.pnlSolenoidSignal.Controls.Add(Me.lblSolenoid2)
        Me.pnlSolenoidSignal.Controls.Add(Me.lblSolenoid4)
        Me.pnlSolenoidSignal.Controls.Add(Me.lblSolenoid3)
        Me.pnlSolenoidSignal.Name = "pnlSolenoidSignal"
        '
        'sigSolenoid4
        '
        Me.sigSolenoid4.FrameWidth = 1
        resources.ApplyResources(Me.sigSolenoid4, "sigSolenoid4")
        Me.sigSolenoid4.Name = "sigSolenoid4"
        Me.sigSolenoid4.d = Signal.EnumSignal.[OFF]
        '
        'sigSolenoid3
        '
        Me.sigSolenoid3.FrameWidth = 1
        resources.ApplyResources(Me.sigSolenoid3, "sigSolenoid3")
        Me.sigSolenoid3.Name = "sigSolenoid3"
        Me.sigSolenoid3.d = Signal.EnumSignal.[OFF]
        '
        'sigSolenoid2
        '
        Me.sigSolenoid2.FrameWidth = 1
        resources.ApplyResources(Me.sigSolenoid2, "sigSolenoid2")
        Me.sigSolenoid2.Name = "sigSolenoid2"
        Me.sigSolenoid2.d = Signal.EnumSignal.[OFF]
        '
        'sigSolenoid1
        '
        Me.sigSolenoid1.FrameWidth = 1
        resources.ApplyResources(Me.sigSolenoid1, "sigSolenoid1")
        Me.sigSolenoid1.Name = "sigSolenoid1"
        Me.sigSolenoid1.d = Signal.EnumSignal.[OFF]
        '
        'lblSolenoid1
        '
        resources.ApplyResources(Me.lblSolenoid1, "lblSolenoid1")
        Me.lblSolenoid1.Name = "lblSolenoid1"
        '
        'lblSolenoid2
        '
        resources.ApplyResources(Me.lblSolenoid2, "lblSolenoid2")
        Me.lblSolenoid2.Name = "lblSolenoid2"
        '
        'lblSolenoid4
        '
        resources.ApplyResources(Me.lblSolenoid4, "lblSolenoid4")
        Me.lblSolenoid4.Name = "lblSolenoid4"
        '
        'lblSolenoid3
        '
        resources.ApplyResources(Me.lblSolenoid3, "lblSolenoid3")
        Me.lblSolenoid3.Name = "lblSolenoid3"
        '
        'lblStatus
        '
        resources.ApplyResources(Me.lblStatus, "lblStatus")
        Me.lblStatus.BackColor = System.Drawing.Color.Black
        Me.lblStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblStatus.ForeColor = System.Drawing.Color.Yellow
        Me.lblStatus.Name = "lblStatus"
        '
        'pnlComSignal
        '
        Me.pnlComSignal.Controls.Add(Me.sigPort)
        Me.pnlComSignal.Controls.Add(Me.lblPort)
        resources.ApplyResources(Me.pnlComSignal, "pnlComSignal")
        Me.pnlComSignal.Name = "pnlComSignal"
        '
        'sigPort
        '
        Me.sigPort.FrameWidth = 1
        resources.ApplyResources(Me.sigPort, "sigPort")
        Me.sigPort.Name = "sigPort"
        Me.sigPort.d = Signal.EnumSignal.[OFF]
        '
        'lblPort
        '
        resources.ApplyResources(Me.lblPort, "lblPort")
        Me.lblPort.Name = "lblPort"
        '
        'lblDateTime
        '
        resources.ApplyResources(Me.lblDateTime, "lblDateTime")
        Me.lblDateTime.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDateTime.Name = "lblDateTime"
        '
        'pnlListType
        '
        Me.pnlListType.Controls.Add(Me.rdoLargeIcon)
        Me.pnlListType.Controls.Add(Me.rdoDetails)
        resources.ApplyResources(Me.pnlListType, "pnlListType")
        Me.pnlListType.Name = "pnlListType"
        '
        'rdoLargeIcon
        '
        resources.ApplyResources(Me.rdoLargeIcon, "rdoLargeIcon")
        Me.rdoLargeIcon.Name = "rdoLargeIcon"
        '
        'rdoDetails
        '
        resources.ApplyResources(Me.rdoDetails, "rdoDetails")
        Me.rdoDetails.Name = "rdoDetails"
        '
        'chkConnectedDevice
        '
        resources.ApplyResources(Me.chkConnectedDevice, "chkConnectedDevice")
        Me.chkConnectedDevice.Name = "chkConnectedDevice"
        '
        'btnSave
        '
        resources.ApplyResources(Me.btnSave, "btnSave")
        Me.btnSave.Name = "btnSave"
        '
        'btnClipBoard
        '
        resources.ApplyResources(Me.btnClipBoard, "btnClipBoard")
        Me.btnClipBoard.Name = "btnClipBoard"
        '
        'btnPrint
        '
        resources.ApplyResources(Me.btnPrint, "btnPrint")
        Me.btnPrint.Name = "btnPrint"
        '
        'pnlBase
        '
        resources.ApplyResources(Me.pnlBase, "pnlBase")
        Me.pnlBase.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlBase.Controls.Add(Me.btnClipBoard)
        Me.pnlBase.Controls.Add(Me.btnPrint)
        Me.pnlBase.Controls.Add(Me.chkConnectedDevice)
        Me.pnlBase.Controls.Add(Me.pnlListType)
        Me.pnlBase.Controls.Add(Me.lvwDevice)
        Me.pnlBase.Controls.Add(Me.btnSave)
        Me.pnlBase.Controls.Add(Me.pnlbottom)
        Me.pnlBase.Name = "pnlBase"
        '
        'pnlbottom
        '
        Me.pnlbottom.Controls.Add(Me.pnlCommand)
        Me.pnlbottom.Controls.Add(Me.lstLog)
        resources.ApplyResources(Me.pnlbottom, "pnlbottom")
        Me.pnlbottom.Name = "pnlbottom"
        '
        'btnCylinders
        '
        resources.ApplyResources(Me.btnCylinders, "btnCylinders")
        Me.btnCylinders.Name = "btnCylinders"
        '
        'frmMain
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.btnCylinders)
        Me.Controls.Add(Me.pnlBase)
        Me.Controls.Add(Me.pnlStatus)
        Me.Controls.Add(Me.btnConfig)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnViewLogs)
        Me.KeyPreview = True
        Me.Name = "frmMain"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.pnlCommand.ResumeLayout(False)
        Me.pnlStatus.ResumeLayout(False)
        Me.pnlSolenoidSignal.ResumeLayout(False)
        Me.pnlComSignal.ResumeLayout(False)
        Me.pnlListType.ResumeLayout(False)
        Me.pnlBase.ResumeLayout(False)
        Me.pnlbottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

    ''' <summary>
    ''' Prepares the main window: fixes its minimum size, loads icons, reads the next free device
    ''' ID, fills the device list, resets the indicators and starts the COM check thread.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The wait cursor is reset only in the Catch; on success, Cursor.Current goes back to
            ' default once the form handles messages again.
            Cursor.Current = Cursors.WaitCursor

            ' The size at load time becomes the minimum, so the window can never shrink below its
            ' initial layout.
            Dim objSize As Size
            objSize.Width = Me.Width
            objSize.Height = Me.Height
            Me.MinimumSize = objSize
            ' The icon comes from the bmp folder under the startup path. A missing or unreadable
            ' file throws into the Catch, which skips every step after it, including the COM check
            ' thread.
            Me.Icon = New Icon(Application.StartupPath + "\bmp\SDM-PC3.ico")
            ' Only the exact culture string "ja-JP" selects the first title; any other value,
            ' including an empty one, gets the second.
            If curCul = "ja-JP" Then
                Text = "SDM-PC3 Docking Station PC Controller (Ver.08439)"
            Else
                Text = "SDM-PC3 Docking Station PC Controller (Ver.08440)"
            End If
            ' The form font comes from the stored settings rather than the designer resources
            ' applied in InitializeComponent.
            Me.Font = g_Setting.Font
            ' Each button image is built from a FileStream that is left open; a Bitmap made from a
            ' stream depends on that stream for as long as the Bitmap exists.
            Me.btnCylinders.Image = New Bitmap(IO.File.OpenRead(Application.StartupPath + "\bmp\MainCylinder.gif"))
            Me.btnConfig.Image = New Bitmap(IO.File.OpenRead(Application.StartupPath + "\bmp\MainConfig.gif"))
            Me.btnViewLogs.Image = New Bitmap(IO.File.OpenRead(Application.StartupPath + "\bmp\MainLog.gif"))
            Me.btnExit.Image = New Bitmap(IO.File.OpenRead(Application.StartupPath + "\bmp\MainExit.gif"))
            Me.btnPrint.Image = New Bitmap(IO.File.OpenRead(Application.StartupPath + "\bmp\btnPrint.gif"))
            Me.btnSave.Image = New Bitmap(IO.File.OpenRead(Application.StartupPath + "\bmp\btnSave.gif"))
            Me.btnClipBoard.Image = New Bitmap(IO.File.OpenRead(Application.StartupPath + "\bmp\btnClipBoard.gif"))

            Me.rdoLargeIcon.Checked = True
            ' Clearing first makes the images below start at index 0. The order of the calls fixes
            ' each image's index, so inserting or reordering one shifts every index after it.
            ilsDeviceSmall.Images.Clear()
            ' Only the large list is refilled below. After this point the small list is left
            ' empty.
            ilsDeviceLarge.Images.Clear()

            ' Each model takes six consecutive slots in the same order: cradle, cradle E, device
            ' _0, device _1, device F, device E. This gives Force 0 to 5, GW3 6 to 11, 04 12 to 17
            ' and the repeated eagle3 icon 18 to 23. For example, DeviceGW3_1.png lands at index 6
            ' + 3 = 9.
            g_ClsOther.AddBmpToImageList(Me.ilsDeviceLarge, Application.StartupPath + "\bmp\CradleForce.png")
            g_ClsOther.AddBmpToImageList(Me.ilsDeviceLarge, Application.StartupPath + "\bmp\CradleForceE.png")
            g_ClsOther.AddBmpToImageList(Me.ilsDeviceLarge, Application.StartupPath + "\bmp\DeviceForce_0.png")
            g_ClsOther.AddBmpToImageList(Me.ilsDeviceLarge, Application.StartupPath + "\bmp\DeviceForce_1.png")
            g_ClsOther.AddBmpToImageList(Me.ilsDeviceLarge, Application.StartupPath + "\bmp\DeviceForceF.png")
            g_ClsOther.AddBmpToImageList(Me.ilsDeviceLarge, Application.StartupPath + "\bmp\DeviceForceE.png")
            g_ClsOther.AddBmpToImageList(Me.ilsDeviceLarge, Application.StartupPath + "\bmp\CradleGW3.png")
            g_ClsOther.AddBmpToImageList(Me.ilsDeviceLarge, Application.StartupPath + "\bmp\CradleGW3E.png")
            g_ClsOther.AddBmpToImageList(Me.ilsDeviceLarge, Application.StartupPath + "\bmp\DeviceGW3_0.png")
            g_ClsOther.AddBmpToImageList(Me.ilsDeviceLarge, Application.StartupPath + "\bmp\DeviceGW3_1.png")
            g_ClsOther.AddBmpToImageList(Me.ilsDeviceLarge, Application.StartupPath + "\bmp\DeviceGW3F.png")
            g_ClsOther.AddBmpToImageList(Me.ilsDeviceLarge, Application.StartupPath + "\bmp\DeviceGW3E.png")
            g_ClsOther.AddBmpToImageList(Me.ilsDeviceLarge, Application.StartupPath + "\bmp\Cradle04.png")
            g_ClsOther.AddBmpToImageList(Me.ilsDeviceLarge, Application.StartupPath + "\bmp\Cradle04E.png")
            g_ClsOther.AddBmpToImageList(Me.ilsDeviceLarge, Application.StartupPath + "\bmp\Device04_0.png")
            g_ClsOther.AddBmpToImageList(Me.ilsDeviceLarge, Application.StartupPath + "\bmp\Device04_1.png")
            g_ClsOther.AddBmpToImageList(Me.ilsDeviceLarge, Application.StartupPath + "\bmp\Device04F.png")
            g_ClsOther.AddBmpToImageList(Me.ilsDeviceLarge, Application.StartupPath + "\bmp\Device04E.png")
            ' These six slots repeat one icon, so this group takes the same six positions as each
            ' group above.
            g_ClsOther.AddBmpToImageList(Me.ilsDeviceLarge, Application.StartupPath + "\bmp\eagle3.ico")
            g_ClsOther.AddBmpToImageList(Me.ilsDeviceLarge, Application.StartupPath + "\bmp\eagle3.ico")
            g_ClsOther.AddBmpToImageList(Me.ilsDeviceLarge, Application.StartupPath + "\bmp\eagle3.ico")
            g_ClsOther.AddBmpToImageList(Me.ilsDeviceLarge, Application.StartupPath + "\bmp\eagle3.ico")
            g_ClsOther.AddBmpToImageList(Me.ilsDeviceLarge, Application.StartupPath + "\bmp\eagle3.ico")
            g_ClsOther.AddBmpToImageList(Me.ilsDeviceLarge, Application.StartupPath + "\bmp\eagle3.ico")

            ' The sorter is set before RefreshDeviceList, so the items it adds are ordered by this
            ' comparer.
            m_Comp = New General.Comparer
            lvwDevice.ListViewItemSorter = m_Comp

            'データベース開く
            Dim oraDB As OleDbCon = _
            New OleDbCon(g_Setting.DataLocation, _
                  "<db-password>", _
                  1000, _
                  10)
            'ID取得
            Dim selectsqlstatements = "SELECT MAX(ID)+1 AS NEW_ID"
            ' The query yields one row with one column, NEW_ID, which is read through
            ' SelectSqlScalar.
            selectsqlstatements = selectsqlstatements & " FROM IDS"

            ' On an empty IDS table, MAX(ID)+1 is NULL and comes back as DBNull, so numbering
            ' starts at 1. With IDs 1 to 7 the result is 8.
            If oraDB.SelectSqlScalar(selectsqlstatements) Is DBNull.Value Then
                g_deviceID = 1
            Else
                ' The query runs a second time here instead of reusing the first result, so
                ' g_deviceID holds the value from this later round trip.
                g_deviceID = oraDB.SelectSqlScalar(selectsqlstatements)
            End If

            'lvwDevice表示用System
            RefreshDeviceList()

            ExclusiveSolenoid("sigSolenoid1")
            ' Status and the port signal are set before the COM check thread is created, so that
            ' thread starts from STANDBY with the port indicator off.
            Status = EnumStatus.STANDBY
            SetPortSignal = False

            ''Bump設定用
            g_MainForm.btnBump.Enabled = g_Setting.CanBumpTest
            'Cal設定用
            g_MainForm.btnCalibration.Enabled = g_Setting.CanCalibration
            'Alarm Set&Check設定用
            g_MainForm.btnAlarmCheck.Enabled = g_Setting.CanAlarmCheck

            ' checkExpiration catches its own exceptions and shows its own message, so a failure
            ' there does not stop the timer or the thread start below.
            checkExpiration()

            ' Change comCheck method
            tmrStatusTime.Enabled = True

            ' The flag is set before Start, so it is already true when ComCheckStart first runs.
            EnableComCheck = True
            'COM Check Start
            m_COMCheckThread = New Threading.Thread(AddressOf ComCheckStart)

            ' As a background thread, it does not keep the process alive once the forms close.
            m_COMCheckThread.IsBackground = True
            m_COMCheckThread.Name = "ComCheckStart"
            ' The thread is started last, so the device list, the indicators and the button states
            ' above are all in place before ComCheckStart runs alongside the UI.
            m_COMCheckThread.Start()

        Catch ex As Exception
            ' Any failure is logged and shown to the user. The steps after the failing one are
            ' skipped, so the form can open without the COM check running.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message() + vbCrLf + ex.StackTrace)
            ' The cursor is restored before the dialog, so the error box is not shown under a wait
            ' cursor.
            Cursor.Current = Cursors.Default
            ' Message000 is the general error text, the same one every message-showing Catch in
            ' these files uses.
            MessageBox.Show(g_ClsAppMessage.GetMessage("Message000"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
