' Loads, shows and collects the settings of one cradle, chosen by the port string given to the
' constructor. On load, if g_Cradles is empty it reads Current.sdm beside the ini file and stops;
' otherwise it fills each page from the SDMBASE object returned by CradleByPort and copies
' cylinder, cylinder gas and inlet values into private edit arrays. Mail and net-time values pass
' through three steps: the Init methods copy them from the cradle into response structures, the
' Disp methods push them into the child forms, and the Edit methods read them back. Both Edit
' methods copy the time zone into the other structure, so the two always end up with the same
' value.
Option Compare Binary
Imports System.ComponentModel
Imports System.Windows.Forms

Partial Public Class frmSDMConfig
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナで必要です。"

    Friend WithEvents nudIW2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudIW1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkIW2 As System.Windows.Forms.CheckBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents chkIW1 As System.Windows.Forms.CheckBox
    Friend WithEvents cmbDateFormat As ComboBox
    Friend WithEvents lblDateFormat As Label
    Friend WithEvents grpInlet As GroupBox
    Friend WithEvents Label15 As Label
    Friend WithEvents Label26 As Label
    Friend WithEvents Label23 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents Label31 As Label
    Friend WithEvents cmbICbase As ComboBox
    Friend WithEvents cmbICgas3 As ComboBox
    Friend WithEvents cmbICgas2 As ComboBox
    Friend WithEvents cmbICgas1 As ComboBox
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents CylinderName As DataGridViewTextBoxColumn
    Friend WithEvents Pno As DataGridViewTextBoxColumn
    Friend WithEvents Sno As DataGridViewTextBoxColumn
    Friend WithEvents YYYMMDD As DataGridViewTextBoxColumn
    Friend WithEvents Usability As DataGridViewCheckBoxColumn
    Friend WithEvents Actualgas As DataGridViewCheckBoxColumn
    Friend WithEvents AirFlush As DataGridViewTextBoxColumn
    Friend WithEvents AirPurge As DataGridViewTextBoxColumn
    Friend WithEvents Column3 As DataGridViewTextBoxColumn
    Friend WithEvents Column9 As DataGridViewTextBoxColumn
    Friend WithEvents Column10 As DataGridViewTextBoxColumn
    Friend WithEvents Column11 As DataGridViewTextBoxColumn
    Friend WithEvents Column12 As DataGridViewCheckBoxColumn
    Friend WithEvents Column13 As DataGridViewTextBoxColumn
    Friend WithEvents Column14 As DataGridViewTextBoxColumn
#End Region

    'データ書き込み後に値が編集されたかを示すフラグ
    Private m_IsModify As Boolean = False
    ''' <summary>
    ''' Set to True at the start of Load and cleared only at the end of the non-empty branch, so it
    ''' stays True after the early exit taken when no cradles are registered.
    ''' </summary>
    Private m_DoNotExec As Boolean = True
    Private m_mailForm As New frmMail
    ''' <summary>
    ''' Working copies of the mail, sender/recipient and net-time settings. They are filled by the
    ''' Init methods, shown by the Disp methods and overwritten by the Edit methods.
    ''' </summary>
    Private m_mailWrite As New BaseCommunication.StructureCommandResponse51
    Private m_FromToWrite As New BaseCommunication.StructureCommandResponse52
    Private m_NetTimeForm As New frmNetTime
    Private m_NetTimeWrite As New BaseCommunication.StructureCommandResponse50

    ' 入力域
    Private m_EditCylinder(11) As SDMBASE.StructureCylinder
    ''' <summary>
    ''' Indexed by cylinder 0 to 11 and gas 0 to 5. VB array bounds are inclusive, so this holds 12
    ''' by 6 entries.
    ''' </summary>
    Private m_EditCylinderGas(11, 5) As SDMBASE.strCylinderGas
    ''' <summary>
    ''' Holds four inlet values, indexes 0 to 3, copied from the cradle during Load.
    ''' </summary>
    Private m_EDITInlet(3) As Integer


    '// **************************************************************************************************
    '// サブルーチン名      :  frmSDMConfig_Load
    '// 機能                :  フォームが読み込まれる時の処理
    '// 付記事項
    '// 作成日時            :  03-11-07
    '// **************************************************************************************************
    Public Sub New(ByVal pt As String)
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        m_port = pt
    End Sub

    Private m_port As String
    ''' <summary>
    ''' The Init and PageShow methods here look up the cradle by m_port. Changing the port after
    ''' Load does not refresh values already shown.
    ''' </summary>
    Public Property CommPort() As String
        Get
            Return m_port
        End Get
        Set(ByVal value As String)
            m_port = value
        End Set
    End Property

    Private Sub frmSDMConfig_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set Do not Exec
        m_DoNotExec = True

        Dim iCounter As Integer

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        '# Set Min-Size
        Dim tSize As System.Drawing.Size
        ' Uses the size the form has at load as its minimum size, so the user cannot shrink it
        ' below the designed layout.
        tSize.Width = Me.Width
        tSize.Height = Me.Height
        Me.MinimumSize = tSize


        '## Form-Icon
        Me.Icon = New System.Drawing.Icon(System.Windows.Forms.Application.StartupPath & "\bmp\Config.ico")

        Me.Font = g_Setting.Font

        If g_Cradles.Count = 0 Then
            '## Read Current-Data
            Dim sCommandFILE As String
            ' InStrRev finds the last backslash, and Mid keeps everything up to and including it.
            ' For example, "C:\App\Set.ini" gives "C:\App\Current.sdm". With no backslash InStrRev
            ' returns 0, Mid returns "", and the bare name "Current.sdm" is used.
            sCommandFILE = Mid(g_Setting.IniFileName, 1, InStrRev(g_Setting.IniFileName, "\")) & "Current.sdm"
            Call SDMfileRead(sCommandFILE)
            ' Leaves before any page is filled and before m_DoNotExec is reset.
            Exit Sub
        Else
            ' The CrLf splits the check box caption over two lines.
            chkDuplicate.Text = "Duplicate" & ControlChars.CrLf & "others"

            'Bump Cal
            Call BumpCalPageShow()

            Call etcPageShow()

            Call InternalPageShow()
            Call AutomaticPageShow()

            ' These calls fill m_mailWrite, m_FromToWrite and m_NetTimeWrite, which the Disp
            ' methods later read.
            Call MailInitSetting()
            Call NetTimeInitSetting()

            Dim tSDM As SDMBASE
            tSDM = g_Cradles.CradleByPort(m_port)

            ' シリンダー設定 - Edit
            For CylinderS As Integer = 0 To 11
                m_EditCylinder(CylinderS) = tSDM.Cylinder(CylinderS)
                ' The gas loop counts 1 to 6 but stores at GasS - 1, so it writes the array's 0 to
                ' 5 range.
                For GasS As Integer = 1 To 6
                    m_EditCylinderGas(CylinderS, GasS - 1) = tSDM.CylinderGas(CylinderS, GasS - 1)
                Next
            Next

            ' 入力域 - Edit
            For iCounter = 0 To 3
                m_EDITInlet(iCounter) = tSDM.Inlet(iCounter)
            Next

            'Cylinder DB値表示
            Call CylinderSetting()

            'Inlet DB値表示
            Call InletSetting()

        End If


        ' Reset Do not exec
        m_DoNotExec = False

    End Sub

    ''' <summary>
    ''' The time zone string has the form sign, two-digit hour, two-digit minute. For example,
    ''' "+0930" gives plus, hour "09" and minute "30". Any first character other than "+", including
    ''' an empty string, selects minus.
    ''' </summary>
    Private Sub NetTimeDispSetting()
        '画面初期時刻表示
        m_NetTimeForm.chkNetTime.Checked = m_NetTimeWrite.Enabled      'NetTime機能使用チェック
        If m_NetTimeForm.chkNetTime.Checked = False Then
            m_NetTimeForm.pnlSetting.Enabled = False
        Else
            m_NetTimeForm.pnlSetting.Enabled = True
        End If
        m_NetTimeForm.txtIP.Text = m_NetTimeWrite.ServerIP 'Server Address
        If Mid(m_NetTimeWrite.TimeZone, 1, 1) = "+" Then 'Time zone Plus
            m_NetTimeForm.rdoPlus.Checked = True
        Else 'Time zone Minus
            m_NetTimeForm.rdoMinus.Checked = True
        End If
        m_NetTimeForm.nudHour.Text = Mid(m_NetTimeWrite.TimeZone, 2, 2) 'Time zone Hour
        m_NetTimeForm.nudMin.Text = Mid(m_NetTimeWrite.TimeZone, 4, 2) 'Time zone Min
        ' Hour 7 and minute 5 become "07:05" for the time picker.
        m_NetTimeForm.dtpExecTime.Text = CStr(m_NetTimeWrite.hour).PadLeft(2, "0"c) & ":" & CStr(m_NetTimeWrite.min).PadLeft(2, "0"c)
    End Sub

    Private Sub NetTimeInitSetting()
        ' If a statement fails, for example because the lookup returns Nothing, that statement is
        ' skipped and the matching field keeps its previous value. No error is raised.
        On Error Resume Next

        Dim tbas As BaseCradle = g_Cradles.CradleByPort(m_port)

        ' Converts the BaseCradle result to SDMBASE implicitly, with no explicit cast.
        Dim tSDM As SDMBASE = tbas

        m_NetTimeWrite.Enabled = tSDM.NetTimeSetting.Enabled        ' receive time adjustment function enable
        m_NetTimeWrite.ServerIP = tSDM.NetTimeSetting.ServerIP      ' Server IP address
        m_NetTimeWrite.TimeZone = tSDM.NetTimeSetting.TimeZone      ' TimeZone
        m_NetTimeWrite.hour = tSDM.NetTimeSetting.hour              ' Adjustment hour
        m_NetTimeWrite.min = tSDM.NetTimeSetting.min                ' Adjustment min
    End Sub

    Private Sub NetTimeEditSetting()
        m_NetTimeWrite.Enabled = m_NetTimeForm.chkNetTime.Checked
        m_NetTimeWrite.ServerIP = m_NetTimeForm.txtIP.Text
        ' Rebuilds the time zone from the child form. For example, plus, hour "9" and minute "0"
        ' give "+0900".
        m_NetTimeWrite.TimeZone = IIf(m_NetTimeForm.rdoPlus.Checked, "+", "-") _
                & m_NetTimeForm.nudHour.Text.PadLeft(2, "0"c) & m_NetTimeForm.nudMin.Text.PadLeft(2, "0"c)
        ' Copies the time zone into the mail structure. Whichever Edit method runs last decides
        ' the time zone both structures hold.
        m_mailWrite.TimeZone = m_NetTimeWrite.TimeZone
        m_NetTimeWrite.hour = m_NetTimeForm.dtpExecTime.Value.Hour
        m_NetTimeWrite.min = m_NetTimeForm.dtpExecTime.Value.Minute
    End Sub

    ''' <summary>
    ''' Parses the time zone the same way as NetTimeDispSetting. The From and To addresses come from
    ''' m_FromToWrite, not m_mailWrite.
    ''' </summary>
    Private Sub MailDispSetting()
        m_mailForm.chkMailFuntion.Checked = m_mailWrite.SendMail    'Send Mail On/Off
        If m_mailForm.chkMailFuntion.Checked = False Then
            m_mailForm.pnlSetting.Enabled = False
        Else
            m_mailForm.pnlSetting.Enabled = True

        End If
        m_mailForm.chkOnlyFAIL.Checked = m_mailWrite.OnlyFail       'Only Fail
        m_mailForm.txtIP.Text = m_mailWrite.ServerIP                'Server Address
        If Mid(m_mailWrite.TimeZone, 1, 1) = "+" Then
            m_mailForm.rdoPlus.Checked = True                           'Time zone Plus
        Else
            m_mailForm.rdoMinus.Checked = True                          'Time zone Minus
        End If
        m_mailForm.nudHour.Text = Mid(m_mailWrite.TimeZone, 2, 2)   'Type zone Hour
        m_mailForm.nudMin.Text = Mid(m_mailWrite.TimeZone, 4, 2)     'Type zone Min
        m_mailForm.txtFrom.Text = m_FromToWrite.SendFrom             'From Address
        m_mailForm.txtTo.Text = m_FromToWrite.SendTo                 'To Address
    End Sub

    Private Sub MailInitSetting()
        ' Failed statements are skipped, so on error any field not yet assigned keeps its previous
        ' value.
        On Error Resume Next

        Dim tbas As BaseCradle = g_Cradles.CradleByPort(m_port)

        Dim tSDM As SDMBASE = tbas

        m_mailWrite.SendMail = tSDM.MailSetting.SendMail
        m_mailWrite.OnlyFail = tSDM.MailSetting.OnlyFail
        m_mailWrite.ServerIP = tSDM.MailSetting.ServerIP
        m_mailWrite.TimeZone = tSDM.MailSetting.TimeZone

        m_FromToWrite.SendFrom = tSDM.MailFromTo.SendFrom
        m_FromToWrite.SendTo = tSDM.MailFromTo.SendTo
    End Sub

    Private Sub MailEditSetting()
        m_mailWrite.SendMail = m_mailForm.chkMailFuntion.Checked      ' Send Mail
        m_mailWrite.ServerIP = m_mailForm.txtIP.Text                  ' Server Address
        m_mailWrite.OnlyFail = m_mailForm.chkOnlyFAIL.Checked          ' Only Fali
        m_mailWrite.TimeZone = IIf(m_mailForm.rdoPlus.Checked, "+", "-") _
            & m_mailForm.nudHour.Text.PadLeft(2, "0"c) & m_mailForm.nudMin.Text.PadLeft(2, "0"c)
        m_NetTimeWrite.TimeZone = m_mailWrite.TimeZone

        m_FromToWrite.SendFrom = m_mailForm.txtFrom.Text
        m_FromToWrite.SendTo = m_mailForm.txtTo.Text
    End Sub

    Private Sub btnCancelSDM_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancelSDM.Click
        Me.Close()
    End Sub


    Private Sub frmSDMConfig_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Asks for confirmation only when m_IsModify is True. Choosing Cancel sets e.Cancel so the
        ' form stays open; choosing OK lets it close.
        If m_IsModify = True Then
            Dim sMsg As String
            sMsg = g_ClsAppMessage.GetMessage("Message056")
            Dim ans As DialogResult = MessageBox.Show(sMsg, System.Windows.Forms.Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
            If ans = Windows.Forms.DialogResult.Cancel Then
                e.Cancel = True
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Flags are stored as integers. A value of exactly 1 checks the box, and every other value
    ''' leaves it unchecked.
    ''' </summary>
    Private Sub BumpCalPageShow()
        On Error Resume Next
        Dim tBump As SDMBASE = g_Cradles.CradleByPort(m_port)

        '# Bump Cal
        ' Flush Timer[Bump]
        nudBumpAirFlush.Value = tBump.BumpTestAirTime1

        ' Sample Gas Timer[Bump]
        nudBumpGas.Value = tBump.BumpTestGasTime


        ' purge Timer[Bump]
        nudBumpAirPurge.Value = tBump.BumpTestAirTime2

        ' Tolerance
        nudTolerance.Minimum = 10
        ' Minimum is set before Value because NumericUpDown throws when Value is outside its
        ' range. Under Resume Next, a threshold below 10 is skipped and the control keeps its
        ' earlier value.
        nudTolerance.Value = tBump.BumpTestThreshold

        '# check Box
        ' Bump Test Auto Cal De
        chkBump2cal.Checked = IIf(tBump.BumpTestFail2Cal = 1, True, False)

        ' Fast Bump Test
        chkFastBump.Checked = IIf(tBump.FastBump = 1, True, False)

        ' Check alarms After Bump
        chkBump2AlarmCheck.Checked = IIf(tBump.CheckAlarmAfterBumpTest = 1, True, False)

        ' BUMPER
        chkAutoBumpPast.Checked = IIf(tBump.AutoBumpPastDue = 1, True, False)

        ' Auto Bump
        chkAutoBump.Checked = IIf(tBump.AutoBump = 1, True, False)

        '# Cylinder Calibration
        ' Flush Timer[Cal]
        nudCalAirFlush.Value = tBump.CalibrationAirTime1

        ' Sample Gas Timer[Cal]
        nudCalGas.Value = tBump.CalibrationGasTime


        ' Purge Timer[Cal]
        nudCalAirPurge.Value = tBump.CalibrationAirTime2

        ' Co2 Zero[Cal]
        cmbCO2Zero.SelectedIndex = tBump.CO2ZeroType

        ' Cal2 Alarms check[Cal]
        chkCal2AlarmCheck.Checked = IIf(tBump.CheckAlarmAfterCalibration = 1, True, False)

        ' BUMPER[Cal]
        chkAutoCalPast.Checked = IIf(tBump.AutoCalPastDue = 1, True, False)

        ' Calibrate[Cal]
        chkManualCal.Checked = IIf(tBump.ManualCal = 1, True, False)
        ' Bump-to-cal is usable only when manual calibration is on. Otherwise it is cleared and
        ' disabled, overriding the value loaded from BumpTestFail2Cal above.
        If chkManualCal.Checked = True Then
            chkBump2cal.Enabled = True
        Else
            chkBump2cal.Checked = False
            chkBump2cal.Enabled = False
        End If

        ' Auto Cal[Cal]
        chkAutoCalibration.Checked = IIf(tBump.AutoCalibration = 1, True, False)

    End Sub

    ''' <summary>
    ''' Here DHCP uses the opposite rule from the bump flags: 0 means off and any nonzero value
    ''' means on.
    ''' </summary>
    Private Sub InternalPageShow()
        On Error Resume Next
        Dim i As Integer
        Dim tbas As SDMBASE = g_Cradles.CradleByPort(m_port)


        '# Network
        chkDHCP.Checked = IIf(tbas.DHCP = 0, False, True)
        txtIP.Text = tbas.IPaddress
        txtSubnet.Text = tbas.Subnetmusk
        txtDGateway.Text = tbas.DefaultGateway


        '# Language
        cmbLanguage.Items.Clear()
        ' Fills the combo box with 17 names read from message keys String239 to String255.
        For i = 239 To 255
            cmbLanguage.Items.Add(g_ClsAppMessage.GetMessage("String" & CStr(i)))
        Next
        ' The index is applied to the full 17-entry list before the String248 entry is removed, so
        ' the stored Language value is counted against the full list.
        cmbLanguage.SelectedIndex = tbas.Language

        ' When Chinese is not enabled, the entry whose text matches String248 is removed after the
        ' selection has already been made.
        If tbas.EnableChinese = False Then
            cmbLanguage.Items.Remove(g_ClsAppMessage.GetMessage("String" & CStr(248)))
        End If

        ' DateFormat
        cmbDateFormat.SelectedIndex = tbas.DateFormat

        '# Overall
        nudUL.Value = tbas.contrast
    End Sub

End Class
