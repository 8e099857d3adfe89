Imports System.Data.OleDb

Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

    'Component: Do not edit by hands!
#Region " Windows フォーム Designer で必要です。 "

    'メモ : 以下のプロシージャは Windows フォーム Designer で必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使用して変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLog))
        Me.lvwHistory = New System.Windows.Forms.ListView()
        Me.mnuList = New System.Windows.Forms.ContextMenu()
        Me.mniDeleteList = New System.Windows.Forms.MenuItem()
        Me.ilsHistory = New System.Windows.Forms.ImageList(Me.components)
        Me.tvwHistory = New System.Windows.Forms.TreeView()
        Me.mnuTree = New System.Windows.Forms.ContextMenu()
        Me.mniDeleteTree = New System.Windows.Forms.MenuItem()
        Me.pnlCondition = New System.Windows.Forms.Panel()
        Me.grpBase = New System.Windows.Forms.GroupBox()
        Me.rdbType = New System.Windows.Forms.RadioButton()
        Me.rdbDate = New System.Windows.Forms.RadioButton()
        Me.chkSerialNo = New System.Windows.Forms.CheckBox()
        Me.chkStationID = New System.Windows.Forms.CheckBox()
        Me.chkUserID = New System.Windows.Forms.CheckBox()
        Me.pnlLeft = New System.Windows.Forms.Panel()
        Me.pnlRight = New System.Windows.Forms.Panel()
        Me.lvwPrintTest = New System.Windows.Forms.ListView()
        Me.chdSno = New System.Windows.Forms.ColumnHeader()
        Me.chdStn = New System.Windows.Forms.ColumnHeader()
        Me.chdUser = New System.Windows.Forms.ColumnHeader()
        Me.chdMdl = New System.Windows.Forms.ColumnHeader()
        Me.chdDt = New System.Windows.Forms.ColumnHeader()
        Me.chdJdg = New System.Windows.Forms.ColumnHeader()
        Me.chdBumpItem = New System.Windows.Forms.ColumnHeader()
        Me.chdBumpCh1 = New System.Windows.Forms.ColumnHeader()
        Me.chdBumpCh2 = New System.Windows.Forms.ColumnHeader()
        Me.chdBumpCh3 = New System.Windows.Forms.ColumnHeader()
        Me.chdBumpCh4 = New System.Windows.Forms.ColumnHeader()
        Me.chdBumpCh5 = New System.Windows.Forms.ColumnHeader()
        Me.chdBumpCh6 = New System.Windows.Forms.ColumnHeader()
        Me.lvwPrint = New System.Windows.Forms.ListView()
        Me.chdSerialNo = New System.Windows.Forms.ColumnHeader()
        Me.chdStationID = New System.Windows.Forms.ColumnHeader()
        Me.chdUserID = New System.Windows.Forms.ColumnHeader()
        Me.chdModel = New System.Windows.Forms.ColumnHeader()
        Me.chdDate = New System.Windows.Forms.ColumnHeader()
        Me.chdJudge = New System.Windows.Forms.ColumnHeader()
        Me.chdItem = New System.Windows.Forms.ColumnHeader()
        Me.chdCh1 = New System.Windows.Forms.ColumnHeader()
        Me.chdCh2 = New System.Windows.Forms.ColumnHeader()
        Me.chdCh3 = New System.Windows.Forms.ColumnHeader()
        Me.chdCh4 = New System.Windows.Forms.ColumnHeader()
        Me.chdCh5 = New System.Windows.Forms.ColumnHeader()
        Me.chdCh6 = New System.Windows.Forms.ColumnHeader()
        Me.splListDetail = New System.Windows.Forms.Splitter()
        Me.pnlDetail = New System.Windows.Forms.Panel()
        Me.lhdHeader = New DockingE2.LogHeader()
        Me.pnlBase = New System.Windows.Forms.Panel()
        Me.splLeftRight = New System.Windows.Forms.Splitter()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.btnClipBoard = New System.Windows.Forms.Button()
        Me.pnlButton = New System.Windows.Forms.Panel()
        Me.btnReport = New System.Windows.Forms.Button()
        Me.mnuHeader = New System.Windows.Forms.ContextMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.MenuItem10 = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.MenuItem7 = New System.Windows.Forms.MenuItem()
        Me.MenuItem8 = New System.Windows.Forms.MenuItem()
        Me.MenuItem9 = New System.Windows.Forms.MenuItem()
        Me.grpSDM6000 = New System.Windows.Forms.GroupBox()
        Me.btnNetwork = New System.Windows.Forms.Button()
        Me.btnImport2 = New System.Windows.Forms.Button()
        Me.pnlCondition.SuspendLayout()
        Me.grpBase.SuspendLayout()
        Me.pnlLeft.SuspendLayout()
        Me.pnlRight.SuspendLayout()
        Me.pnlDetail.SuspendLayout()
        Me.pnlBase.SuspendLayout()
        Me.pnlButton.SuspendLayout()
        Me.grpSDM6000.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvwHistory
        '
        resources.ApplyResources(Me.lvwHistory, "lvwHistory")
        Me.lvwHistory.ContextMenu = Me.mnuList
        Me.lvwHistory.FullRowSelect = True
        Me.lvwHistory.MultiSelect = False
        Me.lvwHistory.Name = "lvwHistory"
        Me.lvwHistory.SmallImageList = Me.ilsHistory
        Me.lvwHistory.UseCompatibleStateImageBehavior = False
        Me.lvwHistory.View = System.Windows.Forms.View.Details
        '
        'mnuList
        '
        Me.mnuList.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mniDeleteList})
        resources.ApplyResources(Me.mnuList, "mnuList")
        '
        'mniDeleteList
        '
        resources.ApplyResources(Me.mniDeleteList, "mniDeleteList")
        Me.mniDeleteList.Index = 0
        '
        'ilsHistory
        '
        Me.ilsHistory.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        resources.ApplyResources(Me.ilsHistory, "ilsHistory")
        Me.ilsHistory.TransparentColor = System.Drawing.Color.Transparent
        '
        'tvwHistory
        '
        resources.ApplyResources(Me.tvwHistory, "tvwHistory")
        Me.tvwHistory.ContextMenu = Me.mnuTree
        Me.tvwHistory.FullRowSelect = True
        Me.tvwHistory.HideSelection = False
        Me.tvwHistory.ImageKey = General_AppMessage.Setup16cmb
        Me.tvwHistory.ImageList = Me.ilsHistory
        Me.tvwHistory.ItemHeight = 18
        Me.tvwHistory.Name = "tvwHistory"
        Me.tvwHistory.SelectedImageKey = General_AppMessage.Setup16cmb
        '
        'mnuTree
        '
        Me.mnuTree.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mniDeleteTree})
        resources.ApplyResources(Me.mnuTree, "mnuTree")
        '
        'mniDeleteTree
        '
        resources.ApplyResources(Me.mniDeleteTree, "mniDeleteTree")
        Me.mniDeleteTree.Index = 0
        '
        'pnlCondition
        '
        resources.ApplyResources(Me.pnlCondition, "pnlCondition")
        Me.pnlCondition.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlCondition.Controls.Add(Me.grpBase)
        Me.pnlCondition.Controls.Add(Me.chkSerialNo)
        Me.pnlCondition.Controls.Add(Me.chkStationID)
        Me.pnlCondition.Controls.Add(Me.chkUserID)
        Me.pnlCondition.Name = "pnlCondition"
        '
        'grpBase
        '
        resources.ApplyResources(Me.grpBase, "grpBase")
        Me.grpBase.Controls.Add(Me.rdbType)
        Me.grpBase.Controls.Add(Me.rdbDate)
        Me.grpBase.Name = "grpBase"
        Me.grpBase.TabStop = False
        '
        'rdbType
        '
        resources.ApplyResources(Me.rdbType, "rdbType")
        Me.rdbType.Checked = True
        Me.rdbType.ImageKey = General_AppMessage.Setup16cmb
        Me.rdbType.Name = "rdbType"
        Me.rdbType.TabStop = True
        '
        'rdbDate
        '
        resources.ApplyResources(Me.rdbDate, "rdbDate")
        Me.rdbDate.ImageKey = General_AppMessage.Setup16cmb
        Me.rdbDate.Name = "rdbDate"
        '
        'chkSerialNo
        '
        resources.ApplyResources(Me.chkSerialNo, "chkSerialNo")
        Me.chkSerialNo.Checked = True
        Me.chkSerialNo.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSerialNo.ImageKey = General_AppMessage.Setup16cmb
        Me.chkSerialNo.Name = "chkSerialNo"
        '
        'chkStationID
        '
        resources.ApplyResources(Me.chkStationID, "chkStationID")
        Me.chkStationID.ImageKey = General_AppMessage.Setup16cmb
        Me.chkStationID.Name = "chkStationID"
        '
        'chkUserID
        '
        resources.ApplyResources(Me.chkUserID, "chkUserID")
        Me.chkUserID.ImageKey = General_AppMessage.Setup16cmb
        Me.chkUserID.Name = "chkUserID"
        '
        'pnlLeft
        '
        resources.ApplyResources(Me.pnlLeft, "pnlLeft")
        Me.pnlLeft.Controls.Add(Me.tvwHistory)
        Me.pnlLeft.Controls.Add(Me.pnlCondition)
        Me.pnlLeft.Name = "pnlLeft"
        '
        'pnlRight
        '
        resources.ApplyResources(Me.pnlRight, "pnlRight")
        Me.pnlRight.Controls.Add(Me.lvwPrintTest)
        Me.pnlRight.Controls.Add(Me.lvwPrint)
        Me.pnlRight.Controls.Add(Me.lvwHistory)
        Me.pnlRight.Controls.Add(Me.splListDetail)
        Me.pnlRight.Controls.Add(Me.pnlDetail)
        Me.pnlRight.Name = "pnlRight"
        '
        'lvwPrintTest
        '
        resources.ApplyResources(Me.lvwPrintTest, "lvwPrintTest")
        Me.lvwPrintTest.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdSno, Me.chdStn, Me.chdUser, Me.chdMdl, Me.chdDt, Me.chdJdg, Me.chdBumpItem, Me.chdBumpCh1, Me.chdBumpCh2, Me.chdBumpCh3, Me.chdBumpCh4, Me.chdBumpCh5, Me.chdBumpCh6})
        Me.lvwPrintTest.Name = "lvwPrintTest"
        Me.lvwPrintTest.UseCompatibleStateImageBehavior = False
        Me.lvwPrintTest.View = System.Windows.Forms.View.Details
        '
        'chdSno
        '
        resources.ApplyResources(Me.chdSno, "chdSno")
        '
        'chdStn
        '
        resources.ApplyResources(Me.chdStn, "chdStn")
        '
        'chdUser
        '
        resources.ApplyResources(Me.chdUser, "chdUser")
        '
        'chdMdl
        '
        resources.ApplyResources(Me.chdMdl, "chdMdl")
        '
        'chdDt
        '
        resources.ApplyResources(Me.chdDt, "chdDt")
        '
        'chdJdg
        '
        resources.ApplyResources(Me.chdJdg, "chdJdg")
        '
        'chdBumpItem
        '
        resources.ApplyResources(Me.chdBumpItem, "chdBumpItem")
        '
        'chdBumpCh1
        '
        resources.ApplyResources(Me.chdBumpCh1, "chdBumpCh1")
        '
        'chdBumpCh2
        '
        resources.ApplyResources(Me.chdBumpCh2, "chdBumpCh2")
        '
        'chdBumpCh3
        '
        resources.ApplyResources(Me.chdBumpCh3, "chdBumpCh3")
        '
        'chdBumpCh4
        '
        resources.ApplyResources(Me.chdBumpCh4, "chdBumpCh4")
        '
        'chdBumpCh5
        '
        resources.ApplyResources(Me.chdBumpCh5, "chdBumpCh5")
        '
        'chdBumpCh6
        '
        resources.ApplyResources(Me.chdBumpCh6, "chdBumpCh6")
        '
        'lvwPrint
        '
        resources.ApplyResources(Me.lvwPrint, "lvwPrint")
        Me.lvwPrint.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdSerialNo, Me.chdStationID, Me.chdUserID, Me.chdModel, Me.chdDate, Me.chdJudge, Me.chdItem, Me.chdCh1, Me.chdCh2, Me.chdCh3, Me.chdCh4, Me.chdCh5, Me.chdCh6})
        Me.lvwPrint.Name = "lvwPrint"
        Me.lvwPrint.UseCompatibleStateImageBehavior = False
        Me.lvwPrint.View = System.Windows.Forms.View.Details
        '
        'chdSerialNo
        '
        resources.ApplyResources(Me.chdSerialNo, "chdSerialNo")
        '
        'chdStationID
        '
        resources.ApplyResources(Me.chdStationID, "chdStationID")
        '
        'chdUserID
        '
        resources.ApplyResources(Me.chdUserID, "chdUserID")
        '
        'chdModel
        '
        resources.ApplyResources(Me.chdModel, "chdModel")
        '
        'chdDate
        '
        resources.ApplyResources(Me.chdDate, "chdDate")
        '
        'chdJudge
        '
        resources.ApplyResources(Me.chdJudge, "chdJudge")
        '
        'chdItem
        '
        resources.ApplyResources(Me.chdItem, "chdItem")
        '
        'chdCh1
        '
        resources.ApplyResources(Me.chdCh1, "chdCh1")
        '
        'chdCh2
        '
        resources.ApplyResources(Me.chdCh2, "chdCh2")
        '
        'chdCh3
        '
        resources.ApplyResources(Me.chdCh3, "chdCh3")
        '
        'chdCh4
        '
        resources.ApplyResources(Me.chdCh4, "chdCh4")
        '
        'chdCh5
        '
        resources.ApplyResources(Me.chdCh5, "chdCh5")
        '
        'chdCh6
        '
        resources.ApplyResources(Me.chdCh6, "chdCh6")
        '
        'splListDetail
        '
        resources.ApplyResources(Me.splListDetail, "splListDetail")
        Me.splListDetail.Name = "splListDetail"
        Me.splListDetail.TabStop = False
        '
        'pnlDetail
        '
        resources.ApplyResources(Me.pnlDetail, "pnlDetail")
        Me.pnlDetail.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlDetail.Controls.Add(Me.lhdHeader)
        Me.pnlDetail.Name = "pnlDetail"
        '
        'lhdHeader
        '
        resources.ApplyResources(Me.lhdHeader, "lhdHeader")
        Me.lhdHeader.AlarmJudge = Nothing
        Me.lhdHeader.BuzzerJudge = Nothing
        Me.lhdHeader.CalDate = New Date(CType(0, Long))
        Me.lhdHeader.CalDatePC = New Date(CType(0, Long))
        Me.lhdHeader.GeneralJudge = Nothing
        Me.lhdHeader.LogType = 0
        Me.lhdHeader.Model = Nothing
        Me.lhdHeader.Name = "lhdHeader"
        Me.lhdHeader.RELNO = 0
        Me.lhdHeader.SdmUsb = 0
        Me.lhdHeader.SEQNO = 0
        '
        'pnlBase
        '
        resources.ApplyResources(Me.pnlBase, "pnlBase")
        Me.pnlBase.Controls.Add(Me.pnlRight)
        Me.pnlBase.Controls.Add(Me.splLeftRight)
        Me.pnlBase.Controls.Add(Me.pnlLeft)
        Me.pnlBase.Name = "pnlBase"
        '
        'splLeftRight
        '
        resources.ApplyResources(Me.splLeftRight, "splLeftRight")
        Me.splLeftRight.Name = "splLeftRight"
        Me.splLeftRight.TabStop = False
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.ImageKey = General_AppMessage.Setup16cmb
        Me.btnClose.Name = "btnClose"
        '
        'btnSave
        '
        resources.ApplyResources(Me.btnSave, "btnSave")
        Me.btnSave.ImageKey = General_AppMessage.Setup16cmb
        Me.btnSave.Name = "btnSave"
        '
        'btnPrint
        '
        resources.ApplyResources(Me.btnPrint, "btnPrint")
        Me.btnPrint.ImageKey = General_AppMessage.Setup16cmb
        Me.btnPrint.Name = "btnPrint"
        '
        'btnClipBoard
        '
        resources.ApplyResources(Me.btnClipBoard, "btnClipBoard")
        Me.btnClipBoard.ImageKey = General_AppMessage.Setup16cmb
        Me.btnClipBoard.Name = "btnClipBoard"
        '
        'pnlButton
        '
        resources.ApplyResources(Me.pnlButton, "pnlButton")
        Me.pnlButton.Controls.Add(Me.btnSave)
        Me.pnlButton.Controls.Add(Me.btnClipBoard)
        Me.pnlButton.Controls.Add(Me.btnPrint)
        Me.pnlButton.Name = "pnlButton"
        '
        'btnReport
        '
        resources.ApplyResources(Me.btnReport, "btnReport")
        Me.btnReport.ImageKey = General_AppMessage.Setup16cmb
        Me.btnReport.Name = "btnReport"
        '
        'mnuHeader
        '
        Me.mnuHeader.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem2, Me.MenuItem10, Me.MenuItem4, Me.MenuItem5, Me.MenuItem6, Me.MenuItem7, Me.MenuItem8, Me.MenuItem9})
        resources.ApplyResources(Me.mnuHeader, "mnuHeader")
        '
        'MenuItem1
        '
        resources.ApplyResources(Me.MenuItem1, "MenuItem1")
        Me.MenuItem1.Index = 0
        '
        'MenuItem2
        '
        resources.ApplyResources(Me.MenuItem2, "MenuItem2")
        Me.MenuItem2.Index = 1
        '
        'MenuItem10
        '
        resources.ApplyResources(Me.MenuItem10, "MenuItem10")
        Me.MenuItem10.Index = 2
        '
        'MenuItem4
        '
        resources.ApplyResources(Me.MenuItem4, "MenuItem4")
        Me.MenuItem4.Index = 3
        '
        'MenuItem5
        '
        resources.ApplyResources(Me.MenuItem5, "MenuItem5")
        Me.MenuItem5.Index = 4
        '
        'MenuItem6
        '
        resources.ApplyResources(Me.MenuItem6, "MenuItem6")
        Me.MenuItem6.Index = 5
        '
        'MenuItem7
        '
        resources.ApplyResources(Me.MenuItem7, "MenuItem7")
        Me.MenuItem7.Index = 6
        '
        'MenuItem8
        '
        resources.ApplyResources(Me.MenuItem8, "MenuItem8")
        Me.MenuItem8.Index = 7
        '
        'MenuItem9
        '
        resources.ApplyResources(Me.MenuItem9, "MenuItem9")
        Me.MenuItem9.Index = 8
        '
        'grpSDM6000
        '
        resources.ApplyResources(Me.grpSDM6000, "grpSDM6000")
        Me.grpSDM6000.Controls.Add(Me.btnNetwork)
        Me.grpSDM6000.Controls.Add(Me.btnImport2)
        Me.grpSDM6000.Name = "grpSDM6000"
        Me.grpSDM6000.TabStop = False
        '
        'btnNetwork
        '
        resources.ApplyResources(Me.btnNetwork, "btnNetwork")
        Me.btnNetwork.ImageKey = General_AppMessage.Setup16cmb
        Me.btnNetwork.Name = "btnNetwork"
        '
        'btnImport2
        '
        resources.ApplyResources(Me.btnImport2, "btnImport2")
        Me.btnImport2.ImageKey = General_AppMessage.Setup16cmb
        Me.btnImport2.Name = "btnImport2"
        '
        'frmLog
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.grpSDM6000)
        Me.Controls.Add(Me.pnlButton)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.pnlBase)
        Me.Controls.Add(Me.btnReport)
        Me.Name = "frmLog"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.pnlCondition.ResumeLayout(False)
        Me.grpBase.ResumeLayout(False)
        Me.pnlLeft.ResumeLayout(False)
        Me.pnlRight.ResumeLayout(False)
        Me.pnlDetail.ResumeLayout(False)
        Me.pnlBase.ResumeLayout(False)
        Me.pnlButton.ResumeLayout(False)
        Me.grpSDM6000.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

    '======================================================================================
    '   Initialize
    '======================================================================================

#Region "メイン画面"

    Private Sub frmData_Load(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles MyBase.Load

        '-------------------------------------------------------------------------------
        '   カーソルローディング
        '-------------------------------------------------------------------------------
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        '-------------------------------------------------------------------------------
        '   ウィンドウサイズの最小値・アイコンの指定
        '-------------------------------------------------------------------------------
        Dim SetMinSize As System.Drawing.Size
        SetMinSize.Width = Me.Width
        SetMinSize.Height = Me.Height
        Me.MinimumSize = SetMinSize
        Me.Icon = New System.Drawing.Icon(Application.StartupPath & "\bmp\History.ico")

        '-------------------------------------------------------------------------------
        '   Font Settings
        '-------------------------------------------------------------------------------
        Me.Font = g_Setting.Font
        lhdHeader.Font = g_Setting.Font

        '-------------------------------------------------------------------------------
        '   Print Button img
        '-------------------------------------------------------------------------------
        Me.btnPrint.Image = New System.Drawing.Bitmap(IO.File.OpenRead(Application.StartupPath & "\bmp\btnPrint.gif"))
        Me.btnReport.Image = New System.Drawing.Bitmap(IO.File.OpenRead(Application.StartupPath & "\bmp\btnPrint.gif"))

        '-------------------------------------------------------------------------------
        '   Save Button
        '-------------------------------------------------------------------------------
        Me.btnSave.Image = New System.Drawing.Bitmap(IO.File.OpenRead(Application.StartupPath & "\bmp\btnSave.gif"))

        '-------------------------------------------------------------------------------
        '   ClipBoardボタン
        '-------------------------------------------------------------------------------
        Me.btnClipBoard.Image = New System.Drawing.Bitmap(IO.File.OpenRead(Application.StartupPath & "\bmp\btnClipBoard.gif"))

        '-------------------------------------------------------------------------------
        '   Open ImageList
        '-------------------------------------------------------------------------------
        Me.ilsHistory.Images.Clear()
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, Application.StartupPath & "\bmp\TreeStation.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, Application.StartupPath & "\bmp\TreeUser.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, Application.StartupPath & "\bmp\TreeYearMonth.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, Application.StartupPath & "\bmp\TreeInterval.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, Application.StartupPath & "\bmp\TreeAlarm.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, Application.StartupPath & "\bmp\TreeCalibration.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, Application.StartupPath & "\bmp\TreeTest.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, Application.StartupPath & "\bmp\TreeEvent.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, Application.StartupPath & "\bmp\TreeIntervalGraph.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, Application.StartupPath & "\bmp\TreeAlarmGraph.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, Application.StartupPath & "\bmp\TreeList.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, Application.StartupPath & "\bmp\TreeEventData.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, Application.StartupPath & "\bmp\TreeMemo.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, Application.StartupPath & "\bmp\TreeNote.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, Application.StartupPath & "\bmp\TreeBarHole.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, Application.StartupPath & "\bmp\barhole.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, Application.StartupPath & "\bmp\TreeSnapShot.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, Application.StartupPath & "\bmp\SnapShot.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, Application.StartupPath & "\bmp\TreeLeakSnap.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, Application.StartupPath & "\bmp\LeakSnap.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, Application.StartupPath & "\bmp\TreeAlarmCheck.gif")

        g_ClsOther.AddBmpToImageList(Me.ilsHistory, Application.StartupPath & "\bmp\TreeSetting.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, Application.StartupPath & "\bmp\TreeDeviceForce.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, Application.StartupPath & "\bmp\TreeDeviceForceCL.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, Application.StartupPath & "\bmp\TreeDeviceForceSM.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, Application.StartupPath & "\bmp\TreeDeviceGW3.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, Application.StartupPath & "\bmp\TreeDeviceGW3CL.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, Application.StartupPath & "\bmp\TreeDeviceGW3SM.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, Application.StartupPath & "\bmp\TreeDevice04.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, Application.StartupPath & "\bmp\TreeDevice04CL.gif")
        g_ClsOther.AddBmpToImageList(Me.ilsHistory, Application.StartupPath & "\bmp\TreeDevice04SM.gif")

        '-------------------------------------------------------------------------------
        '   ボタン選択不可設定
        '-------------------------------------------------------------------------------
        Me.pnlButton.Enabled = False

        '-------------------------------------------------------------------------------
        '   コンテキスト登録
        '-------------------------------------------------------------------------------

        Me.lhdHeader.ContextMenu = mnuHeader

        '-------------------------------------------------------------------------------
        '   初期表示
        '-------------------------------------------------------------------------------
        initialView()

        '-------------------------------------------------------------------------------
        '   終了　初期表示
        '-------------------------------------------------------------------------------
        m_DoNotExec = False

    End Sub

#End Region

End Class
