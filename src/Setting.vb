' Holds the application's settings and moves them between three stores: rights and passwords in
' the M_RIGHTUSE table, scalar options in the main INI file, and cylinder data in CylinderList.ini
' and CommonCylinder.ini beside that INI file. ReadSetting loads the table rows first. It then
' either creates defaults through MakeIniFile when the INI file is missing, or checks each key and
' returns -2 at the first required key that is missing or malformed. WriteSetting saves rights in
' one transaction, reloads the cylinder lists and rewrites the INI file through WriteIniFile.
' Properties carry localized PropertyGrid metadata, clamp or reject values, and many of them raise
' ValueChanged.
Option Explicit On

Imports System.ComponentModel

''' <summary>
''' Fields are Protected so derived classes can reach them. Every side-file path is built from the
''' folder of m_IniFileName, so IniFileName must be set before ReadSetting, WriteSetting,
''' CommonCylinderRead or CommonCylinderWrite runs.
''' </summary>
Public Class Setting
    ''' <summary>
    ''' Full path of the main INI file. Mid(..., 1, InStrRev(..., "\")) keeps everything up to the
    ''' last backslash, so "C:\cfg\app.ini" gives the folder "C:\cfg\" for the side files. With no
    ''' backslash InStrRev returns 0, the prefix is empty, and side files resolve against the
    ''' current directory.
    ''' </summary>
    Protected m_IniFileName As String
    ''' <summary>
    ''' Change flag exposed through IsModify. Nothing in this class sets or clears it, so callers
    ''' own its value.
    ''' </summary>
    Protected m_IsModify As Boolean
    ''' <summary>
    ''' Holds one "name,partno" entry per numbered key in its [Cylinder List] section. ReadSetting
    ''' and WriteSetting parse it, and MakeCylinderListFile creates it.
    ''' </summary>
    Private Const CYLINDER_LIST_FILENAME As String = "CylinderList.ini"
    ''' <summary>
    ''' Tab-separated common cylinder, gas and inlet data, read by CommonCylinderRead and written by
    ''' CommonCylinderWrite. When the file is missing it is extracted from an embedded resource.
    ''' </summary>
    Private Const COMMON_CYLINDER_FILENAME As String = "CommonCylinder.ini"
    ''' <summary>
    ''' Friend so other classes in the assembly can locate the snapshot that UpdateSDMCurrentFile
    ''' writes beside the main INI file.
    ''' </summary>
    Friend Const SDM_CURRENT_FILENAME As String = "Current.sdm"

    ''' <summary>
    ''' Cylinder names and part numbers are parallel arrays: index i of m_Cylinder pairs with index
    ''' i of m_PartNo. Both are resized together, so their lengths match. Both stay Nothing until a
    ''' list has been loaded or created.
    ''' </summary>
    Protected m_Cylinder() As String
    Protected m_PartNo() As String
    ''' <summary>
    ''' Version of the built-in cylinder list, kept under [Last] CylinderListVersion.
    ''' MakeCylinderListVer1 sets it to 1 and writes it at once.
    ''' </summary>
    Protected m_CylinderListVersion As Short

    ''' <summary>
    ''' Leaves the INI path Nothing. Set IniFileName before any read or write, because every path
    ''' here is derived from it.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Only stores the main INI path; nothing is read until ReadSetting is called.
    ''' </summary>
    Public Sub New(ByVal iniFileName As String)
        m_IniFileName = iniFileName
    End Sub

    '   内容    設定内容を読み込む
    '   引数	    そのまま
    '   戻り値	－2   設定内容の誤り
    '           ０    正常終了
    '   備考
    '   作成	    2008/02/20
    '   更新履歴
    Public Function ReadSetting() As Integer
        ' Loads everything in three stages: rights and passwords from the database, then default
        ' creation or a key-by-key read of the INI file, then the cylinder list and common
        ' cylinder data. Returns 0 on success and -2 on the first bad value. On -2, fields read
        ' before the failure keep their new values and later ones keep their old values. Database
        ' errors are not caught here and reach the caller.
        Dim strTmp1 As String
        Dim strTmp2 As String
        Dim strTmp3 As String
        Dim ini As DockingE2.General.IniFile
        Dim sSettingFileName As String      'iniフォルダに有る　設定ファイル名
        Dim TmpCList As String      'テンポラリekt読み込み文字変数
        ' Holds the ARGB integer read from each TrendColor key; 0 doubles as the missing-key
        ' marker.
        Dim iColor As Integer        'デフォルト値で使用
        Dim sngTmp As Single
        ' Starts as Nothing so the Finally block can tell whether a connection was ever opened.
        Dim dbCon As General.OleDbCon = Nothing
        Dim sSql As String
        Dim i As Integer = 1

        Dim strTmp4 As String
        Dim strTmp5 As String

        '>>>>Monitor2 追加

        Try
            ' Opens the system database at g_SysDataLocation. The connection is released in the
            ' Finally block whether or not the reader loop throws.
            dbCon = New DockingE2.General.OleDbCon(g_SysDataLocation, "DB_PASSWORD_PLACEHOLDER", DEFAULT_LOGLISTROWS_SETTING, 10)

            ' Each M_RIGHTUSE row pairs an OBJECT name with its value in ADMIN. Rows whose OBJECT
            ' matches no Case are ignored, and rights with no row keep their previous field
            ' values.
            sSql = "SELECT MR.OBJECT, MR.ADMIN"
            sSql += " FROM M_RIGHTUSE AS MR"
            Dim rsCanUse As System.Data.OleDb.OleDbDataReader = dbCon.SelectSql(sSql)
            While rsCanUse.Read()
                Select Case CStr(rsCanUse.GetValue(0))
                    Case "Password"
                        ' Passwords pass through g_ClsStringHandler.DBNull2NullStr before being
                        ' stored, while the flags below compare ADMIN directly.
                        m_Password = g_ClsStringHandler.DBNull2NullStr(rsCanUse.GetValue(1))
                    Case "UserPassword"
                        m_UserPassword = g_ClsStringHandler.DBNull2NullStr(rsCanUse.GetValue(1))
                    Case "MaintenancePassword"
                        m_MaintenancePassword = g_ClsStringHandler.DBNull2NullStr(rsCanUse.GetValue(1))
                    Case "CanCradleParameterSetting"
                        ' A flag is True only when ADMIN equals "-1". WriteSetting stores
                        ' CInt(True), which is -1, so a saved True reads back as True and a saved
                        ' 0 reads back as False.
                        m_CanCradleParameterSetting = IIf(rsCanUse.GetValue(1) = "-1", True, False)
                    Case "CanDeviceParameterSetting"
                        m_CanDeviceParameterSetting = IIf(rsCanUse.GetValue(1) = "-1", True, False)
                    Case "CanDeviceSensorChoice"
                        m_CanDeviceSensorChoice = IIf(rsCanUse.GetValue(1) = "-1", True, False)
                    Case "CanDeviceSensorSetting"
                        m_CanDeviceSensorSetting = IIf(rsCanUse.GetValue(1) = "-1", True, False)
                    Case "CanCalibration"
                        m_CanCalibration = IIf(rsCanUse.GetValue(1) = "-1", True, False)
                    Case "CanBumpTest"
                        m_CanBumpTest = IIf(rsCanUse.GetValue(1) = "-1", True, False)
                    Case "CanAlarmCheck"
                        m_CanAlarmCheck = IIf(rsCanUse.GetValue(1) = "-1", True, False)
                    Case "VisiblePowerEvent"
                        m_VisiblePowerEvent = IIf(rsCanUse.GetValue(1) = "-1", True, False)
                    Case "VisibleSettingChangeEvent"
                        m_VisibleSettingChangeEvent = IIf(rsCanUse.GetValue(1) = "-1", True, False)
                    Case "frmLog_chkSerialNo"
                        m_frmLog_chkSerialNo = IIf(rsCanUse.GetValue(1) = "-1", True, False)
                    Case "frmLog_chkStationID"
                        m_frmLog_chkStationID = IIf(rsCanUse.GetValue(1) = "-1", True, False)
                    Case "frmLog_chkUserID"
                        m_frmLog_chkUserID = IIf(rsCanUse.GetValue(1) = "-1", True, False)
                    Case "frmLog_rdbType"
                        m_frmLog_rdbType = IIf(rsCanUse.GetValue(1) = "-1", True, False)
                End Select
            End While
            ' The reader is closed inside the Try; if the loop throws, only the connection is
            ' released by Finally.
            rsCanUse.Close()
        Finally
            ' Disconnect runs on success and on exception, and the exception still leaves
            ' ReadSetting.
            If dbCon IsNot Nothing Then
                dbCon.Disconnect()
                dbCon = Nothing
            End If
        End Try


        ' The cylinder list sits beside the main INI file: "C:\cfg\app.ini" gives
        ' "C:\cfg\CylinderList.ini".
        sSettingFileName = Mid(m_IniFileName, 1, InStrRev(m_IniFileName, "\")) & CYLINDER_LIST_FILENAME

        ' First run: with no INI file, MakeIniFile sets and writes the defaults. The cylinder list
        ' is created only if it is also missing, and the result is 0 without reading
        ' CommonCylinder.ini.
        If System.IO.File.Exists(m_IniFileName) = False Then
            MakeIniFile()
            If System.IO.File.Exists(sSettingFileName) = False Then
                MakeCylinderListFile()
            End If

            ReadSetting = 0
        Else 'm_IniファイルがPC上のfileに存在した

            ini = New DockingE2.General.IniFile

            '========== Communication ==========
            m_TimeOutA = CSngComma(ini.ReadValueFromIniFile("Communication", "TimeOutA", "-1", m_IniFileName))
            ' Required numeric keys are read with "-1" as the default. A result of -1 therefore
            ' means the key is absent and stops the read with -2, and an explicit -1 in the file
            ' is treated the same way.
            If m_TimeOutA = -1 Then
                ReadSetting = -2 : Exit Function
            End If
            ' Unlike TimeOutA, TimeOutB is not passed through CSngComma; the text is assigned
            ' straight to the Short field.
            m_TimeOutB = ini.ReadValueFromIniFile("Communication", "TimeOutB", "-1", m_IniFileName)
            If m_TimeOutB = -1 Then
                ReadSetting = -2 : Exit Function
            End If

            '============ Database =============
            m_DataLocation = ini.ReadValueFromIniFile("DatabaseLocation", "DataLocation", "", m_IniFileName)
            ' DataLocation is required: an empty value fails the read instead of falling back to
            ' g_DefLogDataLocation, which is used only when the file is created. The field is set
            ' directly, so the .mdb check in the DataLocation setter is not applied.
            If m_DataLocation = "" Then
                ReadSetting = -2 : Exit Function
            End If

            '=============== LAST ==============
            m_Certificate = ini.ReadValueFromIniFile("Last", "Certificate", "", m_IniFileName)
            ' Certificate and CertificateAlign are optional. Missing keys fall back to
            ' DEFAULT_LAST_CERTIFICATE and DEFAULT_LAST_CERTIFICATE_ALIGN (0).
            If m_Certificate = "" Then 'デフォルト
                m_Certificate = DEFAULT_LAST_CERTIFICATE
            End If

            ' The value is read into tmps first so an empty string is never converted to Short; a
            ' non-empty value is converted on assignment.
            Dim tmps As String = ini.ReadValueFromIniFile("Last", "CertificateAlign", "", m_IniFileName)
            If tmps = "" Then
                m_CertificateAlign = DEFAULT_LAST_CERTIFICATE_ALIGN
            Else
                m_CertificateAlign = tmps
            End If

            '=========== USER DATA =============
            m_UserLogoPath = ini.ReadValueFromIniFile("UserData", "LogoPath", "", m_IniFileName)

            ' A missing key reads as "0", while MakeCylinderListVer1 always records 1.
            m_CylinderListVersion = ini.ReadValueFromIniFile("Last", "CylinderListVersion", "0", m_IniFileName)

            '======== INTERVAL SETTING =========
            m_DownLoadInterval = ini.ReadValueFromIniFile("IntervalSetting", "DownLoadInterval", "-1", m_IniFileName)
            If m_DownLoadInterval = -1 Then
                ReadSetting = -2 : Exit Function
            End If

            '=========== DISPLAYSETTING ========
            strTmp1 = ini.ReadValueFromIniFile("DisplaySetting", "FontName", "", m_IniFileName)
            ' Font needs both a name and a size. The Font object is built only after both have
            ' passed their checks.
            If strTmp1 = "" Then
                ReadSetting = -2 : Exit Function
            End If
            ' CSngComma parses FontSize, and a result of -1 marks a missing key.
            sngTmp = CSngComma(ini.ReadValueFromIniFile("DisplaySetting", "FontSize", "-1", m_IniFileName))
            If sngTmp = -1 Then
                ReadSetting = -2 : Exit Function
            Else
                m_Font = New Drawing.Font(strTmp1, sngTmp)
            End If

            ' Unlike ReCalibrationNotice below, a missing CylinderWillExpireNotice is not an
            ' error; it falls back to DEFAULT_CYLINDER_WILL_EXPIRE_NOTICE (10).
            m_CylinderWillExpireNotice = ini.ReadValueFromIniFile("DisplaySetting", "CylinderWillExpireNotice", "-1", m_IniFileName)
            If m_CylinderWillExpireNotice = -1 Then
                m_CylinderWillExpireNotice = DEFAULT_CYLINDER_WILL_EXPIRE_NOTICE
            End If

            m_ReCalibrationNotice = ini.ReadValueFromIniFile("DisplaySetting", "ReCalibrationNotice", "-1", m_IniFileName)
            If m_ReCalibrationNotice = -1 Then
                ReadSetting = -2 : Exit Function
            End If

            '<< 2008/05/06
            iColor = ini.ReadValueFromIniFile("DisplaySetting", "TrendColor1", "0", m_IniFileName)
            ' WriteIniFile stores colors as ARGB integers through ToArgb, and Color.FromArgb
            ' rebuilds them; opaque red, for example, is stored as -65536. Because 0 marks a
            ' missing key, a stored fully transparent black (ARGB 0) also fails the read.
            If iColor = 0 Then ReadSetting = -2 : Exit Function
            m_TrendColor1 = Color.FromArgb(iColor)
            iColor = ini.ReadValueFromIniFile("DisplaySetting", "TrendColor2", "0", m_IniFileName)
            If iColor = 0 Then ReadSetting = -2 : Exit Function
            m_TrendColor2 = Color.FromArgb(iColor)
            iColor = ini.ReadValueFromIniFile("DisplaySetting", "TrendColor3", "0", m_IniFileName)
            If iColor = 0 Then ReadSetting = -2 : Exit Function
            m_TrendColor3 = Color.FromArgb(iColor)
            iColor = ini.ReadValueFromIniFile("DisplaySetting", "TrendColor4", "0", m_IniFileName)
            If iColor = 0 Then ReadSetting = -2 : Exit Function
            m_TrendColor4 = Color.FromArgb(iColor)
            iColor = ini.ReadValueFromIniFile("DisplaySetting", "TrendColor5", "0", m_IniFileName)
            If iColor = 0 Then ReadSetting = -2 : Exit Function
            m_TrendColor5 = Color.FromArgb(iColor)
            iColor = ini.ReadValueFromIniFile("DisplaySetting", "TrendColor6", "0", m_IniFileName)
            If iColor = 0 Then ReadSetting = -2 : Exit Function
            m_TrendColor6 = Color.FromArgb(iColor)
            '===>>
            m_Printer = ini.ReadValueFromIniFile("DisplaySetting", "Printer", "", m_IniFileName)

            '======= PARAMETERSETTING ==========
            strTmp3 = ini.ReadValueFromIniFile("ParameterSetting", "AutoCalibration", "", m_IniFileName)
            ' Boolean keys are matched case-insensitively against TRUE and FALSE, the text
            ' Boolean.ToString writes. For required flags, any other text, including a missing
            ' key, fails the read.
            If strTmp3.ToUpper = "TRUE" Then
                m_AutoCalibration = True
            ElseIf strTmp3.ToUpper = "FALSE" Then
                m_AutoCalibration = False
            Else
                ReadSetting = -2 : Exit Function
            End If
            ' AutoCalibrationEveryTime is optional. Any text other than TRUE or FALSE leaves the
            ' field as it was, which on a new instance is False.
            strTmp3 = ini.ReadValueFromIniFile("ParameterSetting", "AutoCalibrationEveryTime", "", m_IniFileName)
            If strTmp3.ToUpper = "TRUE" Then
                m_AutoCalibrationEveryTime = True
            ElseIf strTmp3.ToUpper = "FALSE" Then
                m_AutoCalibrationEveryTime = False
            Else
                ' >>> m_AutoCalibrationEveryTimeが設定ファイルに保存されていない場合にはデフォルト値をセット
            End If
            strTmp1 = ini.ReadValueFromIniFile("ParameterSetting", "AutoBumpTest", "", m_IniFileName)
            If strTmp1.ToUpper = "TRUE" Then
                m_AutoBumpTest = True
            ElseIf strTmp1.ToUpper = "FALSE" Then
                m_AutoBumpTest = False
            Else
                ReadSetting = -2 : Exit Function
            End If
            ' AutoCalAllGas and AutoBumpAllGas default to "TRUE" when the key is missing.
            ' Unrecognised text leaves the field unchanged instead of failing the read.
            strTmp4 = ini.ReadValueFromIniFile("ParameterSetting", "AutoCalAllGas", "TRUE", m_IniFileName)
            If strTmp4.ToUpper = "TRUE" Then
                m_AutoCalAllGas = True
            ElseIf strTmp4.ToUpper = "FALSE" Then
                m_AutoCalAllGas = False
            End If
            strTmp5 = ini.ReadValueFromIniFile("ParameterSetting", "AutoBumpAllGas", "TRUE", m_IniFileName)
            If strTmp5.ToUpper = "TRUE" Then
                m_AutoBumpAllGas = True
            ElseIf strTmp5.ToUpper = "FALSE" Then
                m_AutoBumpAllGas = False
            End If

            '>>>>Monitor2 追加
            strTmp5 = ini.ReadValueFromIniFile("ParameterSetting", "FastBump", "TRUE", m_IniFileName)
            ' FastBump defaults to TRUE and DisplayH2_CO-H2onCalibrationGasSelection to FALSE when
            ' absent; neither key can fail the read.
            If strTmp5.ToUpper = "TRUE" Then
                m_FastBump = True
            ElseIf strTmp5.ToUpper = "FALSE" Then
                m_FastBump = False
            End If
            strTmp5 = ini.ReadValueFromIniFile("ParameterSetting", "DisplayH2_CO-H2onCalibrationGasSelection", "FALSE", m_IniFileName)
            If strTmp5.ToUpper = "TRUE" Then
                m_DispH2_COminusH2 = True
            ElseIf strTmp5.ToUpper = "FALSE" Then
                m_DispH2_COminusH2 = False
            End If


            '---/

            strTmp2 = ini.ReadValueFromIniFile("ParameterSetting", "CalibrationAfterTestFailure", "", m_IniFileName)
            ' CalibrationAfterTestFailure and ClearLogAfterStored are required flags.
            If strTmp2.ToUpper = "TRUE" Then
                m_CalibrationAfterTestFailure = True
            ElseIf strTmp2.ToUpper = "FALSE" Then
                m_CalibrationAfterTestFailure = False
            Else
                ReadSetting = -2 : Exit Function
            End If
            strTmp3 = ini.ReadValueFromIniFile("ParameterSetting", "ClearLogAfterStored", "", m_IniFileName)
            If strTmp3.ToUpper = "TRUE" Then
                m_ClearLogAfterStored = True
            ElseIf strTmp3.ToUpper = "FALSE" Then
                m_ClearLogAfterStored = False
            Else
                ReadSetting = -2 : Exit Function
            End If
            ' The three timing values are required. The fields are set directly, so the clamps in
            ' their setters, such as 0..86399 for WaitingTimeForAutoPowerOff, do not apply to
            ' values from the file.
            m_WaitingTimeForAutoProcess = ini.ReadValueFromIniFile("ParameterSetting", "WaitingTimeForAutoProcess", "-1", m_IniFileName)
            If m_WaitingTimeForAutoProcess = -1 Then
                ReadSetting = -2 : Exit Function
            End If

            m_InquiryInterval = ini.ReadValueFromIniFile("ParameterSetting", "InquiryInterval", "-1", m_IniFileName)
            If m_InquiryInterval = -1 Then
                ReadSetting = -2 : Exit Function
            End If

            m_WaitingTimeForAutoPowerOff = ini.ReadValueFromIniFile("ParameterSetting", "WaitingTimeForAutoPowerOff", "-1", m_IniFileName)
            If m_WaitingTimeForAutoPowerOff = -1 Then
                ReadSetting = -2 : Exit Function
            End If

            '>>>Monitor2 Add([カードル設定]-[オートプロセス]-[パスまたは警告発生装置のパワーオフ])
            m_WaitingTimeForAutoPowerOffAfterSuccess = ini.ReadValueFromIniFile("ParameterSetting", "WaitingTimeForAutoPowerOffAfterSuccess", DEFAULT_WAITING_TIME_FOR_AUTO_POWER_OFF_AFTER_SUCCESS, m_IniFileName)
            ' The default passed is DEFAULT_WAITING_TIME_FOR_AUTO_POWER_OFF_AFTER_SUCCESS (15), so
            ' an absent key yields 15. This check therefore trips only on an explicit -1 in the
            ' file.
            If m_WaitingTimeForAutoPowerOffAfterSuccess = -1 Then
                ReadSetting = -2 : Exit Function
            End If
            '---

            '>>>Monitor2 就以外は全て変更起しがあればcal要
            strTmp2 = ini.ReadValueFromIniFile("ParameterSetting", "AlarmCheckAfterBump", "", m_IniFileName)
            ' The alarm-check flags are optional; unrecognised text keeps the current value.
            If strTmp2.ToUpper = "TRUE" Then
                m_AlarmCheckAfterBump = True
            ElseIf strTmp2.ToUpper = "FALSE" Then
                m_AlarmCheckAfterBump = False
            Else
            End If

            strTmp2 = ini.ReadValueFromIniFile("ParameterSetting", "AlarmCheckAfterCalibration", "", m_IniFileName)
            If strTmp2.ToUpper = "TRUE" Then
                m_AlarmCheckAfterCalibration = True
            ElseIf strTmp2.ToUpper = "FALSE" Then
                m_AlarmCheckAfterCalibration = False
            Else
            End If
            ' MaxRetry is required, and a value read here is not raised to the minimum of 1 that
            ' its setter enforces.
            m_MaxRetry = ini.ReadValueFromIniFile("ParameterSetting", "MaxRetry", "-1", m_IniFileName)
            If m_MaxRetry = -1 Then
                ReadSetting = -2 : Exit Function
            End If
            ' MustReadLogs, CSALimit and, further down, VisibleManagementCode are required and
            ' fail the read on any text other than TRUE or FALSE.
            strTmp5 = ini.ReadValueFromIniFile("ParameterSetting", "MustReadLogs", "", m_IniFileName)
            If strTmp5.ToUpper = "TRUE" Then
                Me.m_MustReadLogs = True
            ElseIf strTmp5.ToUpper = "FALSE" Then
                Me.m_MustReadLogs = False
            Else
                ReadSetting = -2 : Exit Function
            End If

            strTmp5 = ini.ReadValueFromIniFile("ParameterSetting", "CSALimit", "", m_IniFileName)
            If strTmp5.ToUpper = "TRUE" Then
                Me.m_CSA_Limit = True
            ElseIf strTmp5.ToUpper = "FALSE" Then
                Me.m_CSA_Limit = False
            Else
                ReadSetting = -2 : Exit Function
            End If
            ' FlowCheckStartTime is not read from the file; every pass through this branch sets it
            ' to 5.
            m_FlowCheckStartTime = 5
            ' Air and purge valve times default to 15 and are stored without the range checks in
            ' their setters.
            m_ValveOpenTimeAirCalibration = ini.ReadValueFromIniFile("ParameterSetting", "ValveOpenTimeAirCalibration", "15", m_IniFileName)
            m_ValveOpenTimeAirBumpTest = ini.ReadValueFromIniFile("ParameterSetting", "ValveOpenTimeAirBumpTest", "15", m_IniFileName)
            m_ValveOpenTimePurgeCalibration = ini.ReadValueFromIniFile("ParameterSetting", "ValveOpenTimePurgeCalibration", "15", m_IniFileName)
            m_ValveOpenTimePurgeBumpTest = ini.ReadValueFromIniFile("ParameterSetting", "ValveOpenTimePurgeBumpTest", "15", m_IniFileName)
            ' ValveOpenTimeCalibration is required. The "-1" default becomes the number -1 in the
            ' Short field, and the comparison below catches it.
            m_ValveOpenTimeCalibration = ini.ReadValueFromIniFile("ParameterSetting", "ValveOpenTimeCalibration", "-1", m_IniFileName)
            If m_ValveOpenTimeCalibration = "-1" Then
                ReadSetting = -2 : Exit Function
            End If
            ' ValveOpenTimeBumpTest falls back to DEFAULT_VALVE_OPEN_TIME_BUMP_TEST (25) instead
            ' of failing.
            m_ValveOpenTimeBumpTest = ini.ReadValueFromIniFile("ParameterSetting", "ValveOpenTimeBumpTest", DEFAULT_VALVE_OPEN_TIME_BUMP_TEST, m_IniFileName)

            ' The value is stored as read, but the MixGasType getter overwrites the field from
            ' curCul on each read.
            m_MixGasType = ini.ReadValueFromIniFile("ParameterSetting", "MixGasType", "0", m_IniFileName)

            ' A missing BumpTestThreshold reads as 30, while MakeIniFile writes THRESHOLD_MAX (50)
            ' into new files.
            m_BumpTestThreshold = ini.ReadValueFromIniFile("ParameterSetting", "BumpTestThreshold", "30", m_IniFileName)

            '>>> メール
            m_SendEmail = ini.ReadValueFromIniFile("Email", "Enabled", "False", m_IniFileName)
            ' The email keys are read without checks; Enabled and OnlyFail default to "False", and
            ' the text fields default to empty.
            m_SendOnlyFail = ini.ReadValueFromIniFile("Email", "OnlyFail", "False", m_IniFileName)
            m_EmailSeverDomain = ini.ReadValueFromIniFile("Email", "SeverDomain", "", m_IniFileName)
            m_EmailServerIP = ini.ReadValueFromIniFile("Email", "ServerIP", "", m_IniFileName)
            ' The stored TimeZone goes into the field, but the TimeZone getter recomputes it from
            ' the local clock.
            m_TimeZone = ini.ReadValueFromIniFile("Email", "TimeZone", "", m_IniFileName)
            m_SendFrom = ini.ReadValueFromIniFile("Email", "SendFrom", "", m_IniFileName)
            m_SendTo = ini.ReadValueFromIniFile("Email", "SendTo", "", m_IniFileName)
            '<<< 

            strTmp2 = ini.ReadValueFromIniFile("ParameterSetting", "VisibleManagementCode", "", m_IniFileName)
            If strTmp2.ToUpper = "TRUE" Then
                m_VisibleManagementCode = True
            ElseIf strTmp2.ToUpper = "FALSE" Then
                m_VisibleManagementCode = False
            Else
                ReadSetting = -2 : Exit Function
            End If

            '======== LOGLIST ==========

            m_LogListMode = CShort(ini.ReadValueFromIniFile("LogList", "LogListMode", "-1", m_IniFileName))
            ' CShort converts explicitly, so non-numeric text throws, and nothing here catches it.
            If m_LogListMode = -1 Then
                ReadSetting = -2 : Exit Function
            End If

            m_LogListRows = CShort(ini.ReadValueFromIniFile("LogList", "LogListRows", "-1", m_IniFileName))
            ' LogListRows is also required, and -1 fails the read.
            If m_LogListRows = -1 Then
                ReadSetting = -2 : Exit Function
            End If

            ' LogListSaveFile is the last required flag before the cylinder data is loaded.
            strTmp2 = ini.ReadValueFromIniFile("LogList", "LogListSaveFile", "", m_IniFileName)
            If strTmp2.ToUpper = "TRUE" Then
                m_LogListSaveFile = True
            ElseIf strTmp2.ToUpper = "FALSE" Then
                m_LogListSaveFile = False
            Else
                ReadSetting = -2 : Exit Function
            End If

            ' The cylinder list has its own Try: any exception while parsing it is logged to
            ' g_AppLog and becomes -2.
            i = 1
            Try
                ' If the list file is missing, it is rebuilt from the built-in entries and
                ' ReadSetting returns 0 at once, skipping CommonCylinderRead.
                If System.IO.File.Exists(sSettingFileName) = False Then
                    MakeCylinderListFile()
                    ReadSetting = 0 : Exit Function
                End If

                ' Keys are read as 1, 2, 3 and so on until the first empty value, so a gap ends
                ' the list: keys 1, 2 and 4 load only two entries.
                While True
                    TmpCList = ini.ReadValueFromIniFile("Cylinder List", i, "", sSettingFileName)
                    If TmpCList = "" Then Exit While

                    ' ReDim Preserve grows both arrays by one slot on each pass and keeps the
                    ' earlier entries.
                    ReDim Preserve m_Cylinder(i - 1)
                    ReDim Preserve m_PartNo(i - 1)

                    ' Each entry splits at its first comma: "Gas A,P-1" gives name "Gas A" and
                    ' part "P-1", and "A,B,C" gives "A" and "B,C". With no comma, InStr returns 0,
                    ' the length becomes -1, Mid throws, and the Catch returns -2.
                    m_Cylinder(i - 1) = Mid$(TmpCList, 1, InStr(TmpCList, ",") - 1)
                    m_PartNo(i - 1) = Mid$(TmpCList, InStr(TmpCList, ",") + 1)

                    i += 1
                End While

                ' On a fresh instance an empty list leaves m_Cylinder as Nothing, so Length throws
                ' and the Catch returns -2. An array loaded by an earlier call is kept and passes
                ' this check.
                If m_Cylinder.Length = 0 Then ReadSetting = -2 : Exit Function
            Catch ex As Exception
                g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
                ReadSetting = -2
                Exit Function
            End Try
            Try
                ' Fills the common cylinder, gas and inlet arrays; a malformed line there throws
                ' and is reported as -2.
                CommonCylinderRead()

            Catch ex As Exception
                g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
                ReadSetting = -2
                Exit Function
            End Try

            '-- 正常終了 --
            ReadSetting = 0
        End If
    End Function

    '   内容    初期設定を行う
    '   引数	    そのまま
    '   戻り値	なし
    '   備考
    '   作成	    2008/02/20
    '   更新履歴
    Private Sub MakeIniFile()
        ' Sets every INI-backed setting to its default, then writes them all with WriteIniFile, so
        ' a newly created file passes the next ReadSetting checks. Rights and passwords keep the
        ' values loaded from the database.
        m_TimeOutA = DEFAULT_TIMEOUT_A
        m_TimeOutB = DEFAULT_TIMEOUT_B

        ' DataLocation takes g_DefLogDataLocation directly, bypassing the .mdb check in the
        ' property setter.
        m_DataLocation = g_DefLogDataLocation
        m_UserLogoPath = ""

        m_Certificate = DEFAULT_LAST_CERTIFICATE
        m_CertificateAlign = DEFAULT_LAST_CERTIFICATE_ALIGN

        ' A new file starts at cylinder list version 1, the same value MakeCylinderListVer1
        ' records.
        m_CylinderListVersion = 1
        m_DownLoadInterval = DEFAULT_DOWNLOAD_INTERVAL
        ' Uses the font family of the system menu font with DEFAULT_FONT_SIZE (11.25).
        m_Font = New Drawing.Font(System.Windows.Forms.SystemInformation.MenuFont.Name, DEFAULT_FONT_SIZE)
        m_CylinderWillExpireNotice = DEFAULT_CYLINDER_WILL_EXPIRE_NOTICE
        m_ReCalibrationNotice = DEFAULT_RECALIBRATION_NOTICE
        ' Color.FromName resolves known color names such as "Lime"; WriteIniFile then stores the
        ' colors as ARGB integers.
        m_TrendColor1 = Color.FromName(DEFAULT_TRENDCOLOR1_STRING)
        m_TrendColor2 = Color.FromName(DEFAULT_TRENDCOLOR2_STRING)
        m_TrendColor3 = Color.FromName(DEFAULT_TRENDCOLOR3_STRING)
        m_TrendColor4 = Color.FromName(DEFAULT_TRENDCOLOR4_STRING)
        m_TrendColor5 = Color.FromName(DEFAULT_TRENDCOLOR5_STRING)
        ' RGB puts red in the low byte, giving 224 + 224*256 = 57568. ColorTranslator.FromOle
        ' reads that back as red 224, green 224 and blue 0, which matches the #E0E000 default on
        ' TrendColor6.
        m_TrendColor6 = ColorTranslator.FromOle(RGB(224, 224, 0))

        m_Printer = ""
        m_AutoCalibrationEveryTime = DEFAULT_AUTO_CALIBRATION_EVERY_TIME
        m_AutoCalibration = DEFAULT_AUTO_CALIBRATION
        m_AutoBumpTest = DEFAULT_AUTO_BUMP_TEST
        m_AutoCalAllGas = DEFAULT_AUTO_CAL_ALL_GAS
        m_AutoBumpAllGas = DEFAULT_AUTO_BUMP_ALL_GAS

        m_CalibrationAfterTestFailure = DEFAULT_CALIBRATION_AFTER_TEST_FAILURE

        m_ClearLogAfterStored = DEFAULT_CLEAR_LOG_AFTER_STORED
        m_WaitingTimeForAutoProcess = DEFAULT_WAITING_TIME_FOR_AUTO_PROCESS
        m_InquiryInterval = DEFAULT_INQUIRY_INTERVAL
        m_WaitingTimeForAutoPowerOff = DEFAULT_WAITING_TIME_FOR_AUTO_POWER_OFF
        '>>>Monitor2 Add([カードル設定]-[オートプロセス]-[パスまたは警告発生装置のパワーオフ])
        m_WaitingTimeForAutoPowerOffAfterSuccess = DEFAULT_WAITING_TIME_FOR_AUTO_POWER_OFF_AFTER_SUCCESS
        '>>>Monitor2 DEFAULT_ALARM_CHECK_AFTER_CALIBRATIONでEDMのAlarmcheck文字追加
        m_AlarmCheckAfterBump = DEFAULT_ALARM_CHECK_AFTER_BUMP
        m_AlarmCheckAfterCalibration = DEFAULT_ALARM_CHECK_AFTER_CALIBRATION
        '<<< 
        m_MaxRetry = DEFAULT_MAX_RETRY
        m_MustReadLogs = DEFAULT_MUST_READ_LOGS
        m_CSA_Limit = DEFAULT_CSA_LIMIT
        m_FastBump = DEFAULT_FAST_BUMP
        m_DispH2_COminusH2 = DEFAULT_DISPH2_COMINUSH2

        m_FlowCheckStartTime = DEFAULT_FLOW_CHECK_START_TIME
        m_ValveOpenTimeAirCalibration = DEFAULT_VALVE_OPEN_TIME_AIR_CALIBRATION
        m_ValveOpenTimeAirBumpTest = DEFAULT_VALVE_OPEN_TIME_AIR_BUMP_TEST
        m_ValveOpenTimePurgeCalibration = DEFAULT_VALVE_OPEN_TIME_PURGE_CALIBRATION
        m_ValveOpenTimePurgeBumpTest = DEFAULT_VALVE_OPEN_TIME_PURGE_BUMP_TEST
        m_ValveOpenTimeCalibration = DEFAULT_VALVE_OPEN_TIME_CALIBRATION
        m_ValveOpenTimeBumpTest = DEFAULT_VALVE_OPEN_TIME_BUMP_TEST
        ' The mix gas type follows the UI culture: 1 for ja-JP, otherwise DEFAULT_SHISDRY (0).
        If curCul = "ja-JP" Then
            m_MixGasType = 1
        Else
            m_MixGasType = DEFAULT_SHISDRY
        End If
        ' New files start with the upper threshold limit, 50.
        m_BumpTestThreshold = THRESHOLD_MAX

        m_VisibleManagementCode = False

        m_SendEmail = DEFAULT_SEND_EMAIL
        m_SendOnlyFail = DEFAULT_SEND_ONLY_FAIL
        m_EmailServerIP = DEFAULT_EMAIL_SERVER_IP
        ' Built from the current UTC offset: a TimeSpan of 09:00:00 becomes "090000" once the
        ' colons are removed, then "+090000" once the sign is added. An offset of -05:00:00 gives
        ' "-050000" and keeps its own sign. The TimeZone getter trims this to five characters.
        Dim be As TimeZoneInfo = TimeZoneInfo.Local
        m_TimeZone = be.GetUtcOffset(Now).ToString.Replace(":", "")
        If Mid(m_TimeZone, 1, 1) <> "-" Then
            m_TimeZone = "+" + m_TimeZone
        End If
        m_SendFrom = DEFAULT_SEND_FROM
        m_SendTo = DEFAULT_SEND_TO

        m_LogListMode = DEFAULT_LOGLISTMODE
        m_LogListRows = DEFAULT_LOGLISTROWS_SETTING
        m_LogListSaveFile = DEFAULT_LOGLISTSAVEFILE

        ' Writing last makes sure the file exists and holds every key the reader expects.
        WriteIniFile()
    End Sub


    '   内容    カードルの現在状況を設定ファイルに記録する
    '   引数	    cradle
    '   戻り値	なし
    '   備考
    '   作成	    2011/02/13
    '   更新履歴
    Public Sub UpdateSDMCurrentFile(ByRef cradle As SDMBASE)
        ' Writes one cradle's settings, cylinders, gases, inlets and adsorbed gases to Current.sdm
        ' as INI sections and keys, one key per WriteValueToIniFile call.
        Dim strTmp As String = ""
        ' The folder comes from g_Setting, the shared instance, not from this object's own
        ' IniFileName.
        Dim fpath As String = Mid(g_Setting.IniFileName, 1, InStrRev(g_Setting.IniFileName, "\")) & SDM_CURRENT_FILENAME
        Dim ini As DockingE2.General.IniFile = New DockingE2.General.IniFile
        Dim i As Integer
        Dim n As Integer
        Dim gas As SDMBASE.strCylinderGas
        Dim cyl As SDMBASE.StructureCylinder

        ' The cradle's DateTime value is written first, under its own section.
        ini.WriteValueToIniFile("DateTime", "DateTime", cradle.DateTime, fpath)
        'Bump
        ini.WriteValueToIniFile("Bump", "BumpAirFlush", cradle.BumpTestAirTime1, fpath)
        ini.WriteValueToIniFile("Bump", "BumpGas", cradle.BumpTestGasTime, fpath)
        ini.WriteValueToIniFile("Bump", "BumpAirPurge", cradle.BumpTestAirTime2, fpath)
        ini.WriteValueToIniFile("Bump", "Tolerance", cradle.BumpTestThreshold, fpath)
        ini.WriteValueToIniFile("Bump", "Bump2cal", cradle.BumpTestFail2Cal, fpath)
        '>>>Monitor2 Add
        ini.WriteValueToIniFile("Bump", "FastBump", cradle.FastBump, fpath)
        ini.WriteValueToIniFile("Bump", "Bump2AlarmCheck", cradle.CheckAlarmAfterBumpTest, fpath)
        ini.WriteValueToIniFile("Bump", "AutoBumpPastDue", cradle.AutoBumpPastDue, fpath)
        ini.WriteValueToIniFile("Bump", "AutoBump", cradle.AutoBump, fpath)
        'Calibration
        ini.WriteValueToIniFile("Calibration", "CalAirFlush", cradle.CalibrationAirTime1, fpath)
        ini.WriteValueToIniFile("Calibration", "CalGas", cradle.CalibrationGasTime, fpath)
        ini.WriteValueToIniFile("Calibration", "CalAirPurge", cradle.CalibrationAirTime2, fpath)

        '>>>Monitor2 Add
        ini.WriteValueToIniFile("Calibration", "Cal2AlarmCheck", cradle.CheckAlarmAfterCalibration, fpath)
        ini.WriteValueToIniFile("Calibration", "ManulaCal", cradle.ManualCal, fpath)
        ini.WriteValueToIniFile("Calibration", "AutoCalPastDue", cradle.AutoCalPastDue, fpath)
        ini.WriteValueToIniFile("Calibration", "AutoCalibration", cradle.AutoCalibration, fpath)
        'Down Load
        ini.WriteValueToIniFile("Download", "AutoDownload", cradle.AutoDownload, fpath)
        ini.WriteValueToIniFile("Download", "DownLoadInterval", cradle.DownloadCycle, fpath)
        ini.WriteValueToIniFile("Download", "ManualDownload", cradle.ManualDownload, fpath)
        'PowerOff
        ini.WriteValueToIniFile("PowerSaving", "Poff", cradle.AutoPowerOffTime, fpath)
        ini.WriteValueToIniFile("PowerSaving", "PoffPASS", cradle.PassPowerOffTime, fpath)
        'Notice Days
        ini.WriteValueToIniFile("Notice", "BumpIcon", cradle.noticeDays.Bump.OnOff, fpath)
        ini.WriteValueToIniFile("Notice", "BumpRemainingDays", cradle.noticeDays.Bump.RemainingDays, fpath)
        ini.WriteValueToIniFile("Notice", "CalIcon", cradle.noticeDays.Calibration.OnOff, fpath)
        ini.WriteValueToIniFile("Notice", "CalRemainingDays", cradle.noticeDays.Calibration.RemainingDays, fpath)
        ini.WriteValueToIniFile("Notice", "CylinderIcon", cradle.noticeDays.Cylinder.OnOff, fpath)
        ini.WriteValueToIniFile("Notice", "CylinderRemainingDays", cradle.noticeDays.Cylinder.RemainingDays, fpath)

        ini.WriteValueToIniFile("etc", "PasswordON", cradle.PasswordOnOff, fpath)
        ' The password is passed through EncryptString before it is stored; every other value is
        ' written as given.
        strTmp = EncryptString(cradle.Password, "ENCRYPTION_KEY_PLACEHOLDER")
        ini.WriteValueToIniFile("etc", "Password", strTmp, fpath)
        'Network
        ini.WriteValueToIniFile("Network", "DHCP", cradle.DHCP, fpath)
        ini.WriteValueToIniFile("Network", "IP", cradle.IPaddress, fpath)
        ini.WriteValueToIniFile("Network", "Subnet", cradle.Subnetmusk, fpath)
        ini.WriteValueToIniFile("Network", "DGateway", cradle.DefaultGateway, fpath)
        'Language
        ini.WriteValueToIniFile("Language", "Type", cradle.Language, fpath)
        ini.WriteValueToIniFile("Language", "SimplifiedChinese", cradle.EnableChinese, fpath)
        'etc
        ini.WriteValueToIniFile("etc", "Contrast", cradle.contrast, fpath)
        ini.WriteValueToIniFile("etc", "DateType", cradle.DateFormat, fpath)
        'Email
        ini.WriteValueToIniFile("Mail", "Enabled", cradle.MailSetting.SendMail, fpath)
        ini.WriteValueToIniFile("Mail", "OnlyFail", cradle.MailSetting.OnlyFail, fpath)
        ini.WriteValueToIniFile("Mail", "ServerIP", cradle.MailSetting.ServerIP, fpath)
        ini.WriteValueToIniFile("Mail", "TimeZone", cradle.MailSetting.TimeZone, fpath)
        ini.WriteValueToIniFile("Mail", "SendFrom", cradle.MailFromTo.SendFrom, fpath)
        ini.WriteValueToIniFile("Mail", "SendTo", cradle.MailFromTo.SendTo, fpath)
        'Net Time
        ini.WriteValueToIniFile("NetTime", "Enabled", cradle.NetTimeSetting.Enabled, fpath)
        ini.WriteValueToIniFile("NetTime", "ServerIP", cradle.NetTimeSetting.ServerIP, fpath)
        ini.WriteValueToIniFile("NetTime", "TimeZone", cradle.NetTimeSetting.TimeZone, fpath)
        ' Hour and minute are padded to two digits, so hour 7 and minute 5 give "07:05".
        ini.WriteValueToIniFile("NetTime", "ExecTime", CStr(cradle.NetTimeSetting.hour).PadLeft(2, "0") & ":" & CStr(cradle.NetTimeSetting.min).PadLeft(2, "0"), fpath)
        'Auto
        Select Case cradle.AutoType
            ' AutoType 0, 1 and 2 select the labels written under [Automatic] Execution.
            Case 0
                strTmp = "Bump test"
            Case 1
                strTmp = "Calibration"
            Case 2
                strTmp = "Alarm check"
        End Select
        ini.WriteValueToIniFile("Automatic", "Execution", strTmp, fpath)
        ' AutoTime.Data1 and Data2 are formatted as HH:MM, the same way as the NetTime time.
        ini.WriteValueToIniFile("Automatic", "ExecTime", CStr(cradle.AutoTime.Data1).PadLeft(2, "0") & ":" & CStr(cradle.AutoTime.Data2).PadLeft(2, "0"), fpath)
        ini.WriteValueToIniFile("Automatic", "DayOfWeek", cradle.AutoWeekly, fpath)

        'Cylinder
        For i = 0 To 11
            ' Twelve cylinder slots, keys 1 to 12. Each is a tab-joined line of 15 fields in the
            ' order that CommonCylinderRead splits.
            cyl = cradle.Cylinder(i)

            ' A blank name is written as "---" so the first field is never empty.
            strTmp = IIf(Trim(cyl.CylinderName) = "", "---", cyl.CylinderName) & vbTab
            strTmp = strTmp & cyl.PNo & vbTab
            strTmp = strTmp & cyl.SNo & vbTab
            strTmp = strTmp & cyl.YYYMMDD & vbTab
            strTmp = strTmp & cyl.valid & vbTab
            strTmp = strTmp & cyl.RealGas & vbTab
            strTmp = strTmp & cyl.AirFlush & vbTab
            strTmp = strTmp & cyl.AirPurge & vbTab
            strTmp = strTmp & cyl.BumpGasSuction & vbTab
            strTmp = strTmp & cyl.CalGasSuction & vbTab
            strTmp = strTmp & cyl.GasRetentionSuction & vbTab
            strTmp = strTmp & cyl.GasResidenceTime & vbTab
            strTmp = strTmp & cyl.SH & vbTab
            strTmp = strTmp & cyl.SHupperlimit & vbTab
            strTmp = strTmp & cyl.SHunderlimit

            ini.WriteValueToIniFile("Cylinder", i + 1, strTmp, fpath)
        Next

        ' Gas lines go to sections CylinderGas1 to CylinderGas12 with keys 1 to 6, four
        ' tab-separated fields each, for 12 x 6 = 72 lines.
        For i = 0 To 11
            For n = 0 To 5
                gas = cradle.CylinderGas(i, n)

                strTmp = IIf(Trim(gas.GasName) = "", "---", gas.GasName) & vbTab
                strTmp = strTmp & gas.concentration & vbTab
                strTmp = strTmp & gas.unit & vbTab
                strTmp = strTmp & gas.allowance

                ini.WriteValueToIniFile("CylinderGas" & i + 1, n + 1, strTmp, fpath)
            Next
        Next
        'Inlet
        ini.WriteValueToIniFile("Inlet", "GAS1", cradle.Inlet(0), fpath)
        ini.WriteValueToIniFile("Inlet", "GAS2", cradle.Inlet(1), fpath)
        ini.WriteValueToIniFile("Inlet", "GAS3", cradle.Inlet(2), fpath)
        ini.WriteValueToIniFile("Inlet", "base", cradle.Inlet(3), fpath)

        'AdsorbedGas
        Dim ag As String()
        ' Thirty adsorbed-gas entries, keys 1 to 30, are taken from AdsorbedGas indexes 0 to 29.
        For i = 1 To 30
            ' The nine-slot array alternates five values with four tabs, and String.Concat joins
            ' them into one line: name, low, boundary, high and flag.
            ReDim ag(8)
            ag(0) = cradle.AdsorbedGas(i - 1).GasName
            ag(1) = vbTab
            ag(2) = cradle.AdsorbedGas(i - 1).LowFc
            ag(3) = vbTab
            ag(4) = cradle.AdsorbedGas(i - 1).Boundary
            ag(5) = vbTab
            ag(6) = cradle.AdsorbedGas(i - 1).HighFc
            ag(7) = vbTab
            ag(8) = cradle.AdsorbedGas(i - 1).SDMflag
            strTmp = String.Concat(ag)

            ini.WriteValueToIniFile("AdsorbedGas", i, strTmp, fpath)
        Next
    End Sub

    '   内容    シリンダーの一覧ファイルを作成する
    '   引数	    なし
    '   戻り値	なし
    '   備考    予めSupportバージョンのデータを格納した一覧を作成する。
    '   作成	    2008/02/20
    '   更新履歴
    Private Sub MakeCylinderListFile()
        ' Builds the built-in cylinder list in memory and writes it to CylinderList.ini, replacing
        ' whatever m_Cylinder and m_PartNo held before.
        Dim ini As DockingE2.General.IniFile = New DockingE2.General.IniFile
        Dim sSettingFileName As String      'iniフォルダに有る　設定ファイル名
        Dim i As Integer

        ' ReDim to upper bound 25 gives 26 slots: indexes 0 to 18 are filled here and 19 to 25 by
        ' MakeCylinderListVer1. The two sizes must change together.
        ReDim m_Cylinder(25)
        ReDim m_PartNo(25)

        ' The fixed entries below keep their order: index 0 becomes key 1 in the list file, and so
        ' on.
        m_Cylinder(0) = "CH4(50 %LEL)/O2(12%)/H2S (25 ppm)/CO(50 ppm)"
        m_PartNo(0) = "81-0154RK-02"
        m_Cylinder(1) = "Isobutane(50 %LEL)/O2(12%)/H2S (25 ppm)/CO(50 ppm)"
        m_PartNo(1) = "81-0158RK-02"
        m_Cylinder(2) = "Hexane(15 %LEL)/O2(12%)/H2S (25 ppm)/CO(50 ppm)"
        m_PartNo(2) = "81-0155RK-02"
        m_Cylinder(3) = "CH4(50 %LEL)/O2(12%)/CO(50 ppm)"
        m_PartNo(3) = "81-0090RK-03"
        m_Cylinder(4) = "Hexane(15 %LEL)/O2(12%)/CO(50 ppm)"
        m_PartNo(4) = "81-0089RK-03"
        m_Cylinder(5) = "Propane(50 %LEL)/O2(12%)/CO(50 ppm)"
        m_PartNo(5) = "81-0092RK-03"
        m_Cylinder(6) = "Pentane(25 %LEL)/O2(12%)/CO(50 ppm)"
        m_PartNo(6) = "81-0093RK-03"
        m_Cylinder(7) = "CO2 (5000 ppm)"
        m_PartNo(7) = "81-0071RK-03"
        m_Cylinder(8) = "CO2 (2.5 vol%)"
        m_PartNo(8) = "81-0072RK-03"
        m_Cylinder(9) = "CO2 (15 vol%)"
        m_PartNo(9) = "81-0073RK-03"

        'No.16
        m_Cylinder(10) = "CH4 (100 vol%)"
        m_PartNo(10) = "81-0016RK-05"
        'No.17
        m_Cylinder(11) = "H2 (50 %LEL)"
        m_PartNo(11) = "81-0002RK-03"

        'Monitor 2
        m_Cylinder(12) = "SO2 (5 ppm)"
        m_PartNo(12) = "81-0170RK-02"
        m_Cylinder(13) = "NH3 (10 ppm)"
        m_PartNo(13) = "81-0175RK-02"
        m_Cylinder(14) = "PH3 (0.55 ppm)"
        m_PartNo(14) = "81-0185RK-02"
        m_Cylinder(15) = "Cl2 (2 ppm)"
        m_PartNo(15) = "81-0192RK-02"
        m_Cylinder(16) = "HCN (10 ppm)"
        m_PartNo(16) = "81-0196RK-02"
        m_Cylinder(17) = "Isobutylene (10 ppm)"
        m_PartNo(17) = "81-0103RK-03"
        m_Cylinder(18) = "Isobutylene (100 ppm)"
        m_PartNo(18) = "81-0104RK-03"

        '32ビット対応によりバージョン1のリストに、追加された機種を追加
        MakeCylinderListVer1(19)


        '==================================================================

        ' 設定ファイル名を定める
        sSettingFileName = Mid(m_IniFileName, 1, InStrRev(m_IniFileName, "\")) & CYLINDER_LIST_FILENAME

        ' セットアップリストへ記録する
        For i = 0 To UBound(m_Cylinder)
            ' Entries are written as "name,partno" under keys 1 to 26, the format ReadSetting
            ' splits at the first comma. A name must therefore not contain a comma, or the read
            ' splits it there.
            ini.WriteValueToIniFile("Cylinder List", i + 1, m_Cylinder(i) & "," & m_PartNo(i), sSettingFileName)
        Next i
    End Sub


    ' 2007/11/28
    ' ver1のシリンダーリストから追加された機種を作成する
    ' noには追加されるシリンダー機種の総数が与えられ、その数の機種を追加する
    ' MakeCylinderFileが実行された後に呼び出される必要がある
    Private Sub MakeCylinderListVer1(ByVal no As Short)
        ' Fills seven entries starting at index no, so no + 6 must be within the arrays' bounds;
        ' with no = 19 the last index is 25. It also records version 1 in the main INI file at
        ' once, separately from WriteIniFile.
        Dim ini As DockingE2.General.IniFile = New DockingE2.General.IniFile

        m_CylinderListVersion = 1
        ' The version is written straight to the main INI file, even when that file is about to be
        ' rewritten by WriteIniFile.
        ini.WriteValueToIniFile("Last", "CylinderListVersion", m_CylinderListVersion, m_IniFileName)

        m_Cylinder(no) = "CH4 (50 %LEL)"
        m_PartNo(no) = "81-0012RK-01"
        m_Cylinder(no + 1) = "Isobutane (50 %LEL)"
        m_PartNo(no + 1) = "81-0018RK-03"
        m_Cylinder(no + 2) = "Hexane (15 %LEL)"
        m_PartNo(no + 2) = "81-0007RK-01"
        m_Cylinder(no + 3) = "Propane (50 %LEL)"
        m_PartNo(no + 3) = "81-0004RK-03"
        m_Cylinder(no + 4) = "CO (50 ppm)"
        m_PartNo(no + 4) = "81-0064RK-03"
        m_Cylinder(no + 5) = "H2S (25 ppm)"
        m_PartNo(no + 5) = "81-0151RK-02"
        'No.10
        m_Cylinder(no + 6) = "Nitrogen (100 vol%)"
        m_PartNo(no + 6) = "81-0078RK-03"
    End Sub


    '   内容    設定内容を記録する
    '   引数	    なし
    '   戻り値	-1,-2：失敗
    '           ０：成功
    '   備考
    '   作成	    2008/02/20
    '   更新履歴
    '   1.00	変更申請No1.48で仕様変更
    '   1.01	message36を加筆
    Public Function WriteSetting() As Integer
        ' Saves in three steps: rights and passwords go to M_RIGHTUSE in one transaction, the
        ' cylinder list and common cylinder data are reloaded from their files, and the main INI
        ' file is rewritten. Returns 0 on success, -1 when an error escapes to the outer Catch and
        ' -2 when cylinder data cannot be loaded. On -1 or -2 the INI file is not rewritten.
        Dim i As Integer
        Dim ini As DockingE2.General.IniFile
        Dim sSettingFileName As String
        Dim sTmpCList As String      'テンポラリekt読み込み文字変数

        ' Shows the wait cursor while the database and file work runs.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        '----- ユーザ情報登録設定処理 -----
        Dim dbCon As General.OleDbCon = Nothing

        Try

            ' Uses the same connection parameters as ReadSetting.
            dbCon = New DockingE2.General.OleDbCon(g_SysDataLocation, "DB_PASSWORD_PLACEHOLDER", DEFAULT_LOGLISTROWS_SETTING, 10)
            ' Every UPDATE and INSERT below runs in this transaction and is committed together.
            dbCon.BeginTrans()
            Dim iResult As Integer = 0

            'パスワード変更
            Try
                Dim sSql As String = "UPDATE M_RIGHTUSE"
                sSql += " SET"
                sSql += " ADMIN = " + dbCon.Val2SqlStr(m_Password)
                sSql += " WHERE OBJECT = 'Password'"
                dbCon.ExecuteSql(sSql)

                sSql = "UPDATE M_RIGHTUSE"
                sSql += " SET"
                sSql += " ADMIN = " + dbCon.Val2SqlStr(m_UserPassword)
                sSql += " WHERE OBJECT = 'UserPassword'"
                dbCon.ExecuteSql(sSql)

                sSql = "UPDATE M_RIGHTUSE"
                sSql += " SET"
                sSql += " ADMIN = " + dbCon.Val2SqlStr(m_MaintenancePassword)
                sSql += " WHERE OBJECT = 'MaintenancePassword'"
                dbCon.ExecuteSql(sSql)

                sSql = "UPDATE M_RIGHTUSE"
                sSql += " SET"
                ' CInt(True) is -1 and CInt(False) is 0, the values ReadSetting tests against
                ' "-1".
                sSql += " ADMIN = " + dbCon.Val2SqlStr(CInt(m_CanCradleParameterSetting))
                sSql += " WHERE OBJECT = 'CanCradleParameterSetting'"
                ' The ExecuteSql result is compared with 0, and 0 leads to an INSERT, so this
                ' right is created when its row does not exist yet. Only
                ' CanCradleParameterSetting, VisibleSettingChangeEvent and CanDeviceSensorChoice
                ' get this fallback; the other updates rely on their rows existing already.
                iResult = dbCon.ExecuteSql(sSql)
                If iResult = 0 Then
                    'レコード作成
                    sSql = "INSERT INTO M_RIGHTUSE (ADMIN, [OBJECT]) VALUES "
                    sSql += "(" + dbCon.Val2SqlStr(CInt(m_CanCradleParameterSetting))
                    sSql += " , 'CanCradleParameterSetting')"
                    dbCon.ExecuteSql(sSql)
                End If

                sSql = "UPDATE M_RIGHTUSE"
                sSql += " SET"
                sSql += " ADMIN = " + dbCon.Val2SqlStr(CInt(m_CanDeviceParameterSetting))
                sSql += " WHERE OBJECT = 'CanDeviceParameterSetting'"
                dbCon.ExecuteSql(sSql)

                sSql = "UPDATE M_RIGHTUSE"
                sSql += " SET"
                sSql += " ADMIN = " + dbCon.Val2SqlStr(CInt(m_CanDeviceSensorSetting))
                sSql += " WHERE OBJECT = 'CanDeviceSensorSetting'"
                dbCon.ExecuteSql(sSql)

                sSql = "UPDATE M_RIGHTUSE"
                sSql += " SET"
                sSql += " ADMIN = " + dbCon.Val2SqlStr(CInt(m_CanCalibration))
                sSql += " WHERE OBJECT = 'CanCalibration'"
                dbCon.ExecuteSql(sSql)

                sSql = "UPDATE M_RIGHTUSE"
                sSql += " SET"
                sSql += " ADMIN = " + dbCon.Val2SqlStr(CInt(m_CanBumpTest))
                sSql += " WHERE OBJECT = 'CanBumpTest'"
                dbCon.ExecuteSql(sSql)

                sSql = "UPDATE M_RIGHTUSE"
                sSql += " SET"
                sSql += " ADMIN = " + dbCon.Val2SqlStr(CInt(m_CanAlarmCheck))
                sSql += " WHERE OBJECT = 'CanAlarmCheck'"
                dbCon.ExecuteSql(sSql)

                sSql = "UPDATE M_RIGHTUSE"
                sSql += " SET"
                sSql += " ADMIN = " + dbCon.Val2SqlStr(CInt(m_VisiblePowerEvent))
                sSql += " WHERE OBJECT = 'VisiblePowerEvent'"
                dbCon.ExecuteSql(sSql)
                sSql = "UPDATE M_RIGHTUSE"
                sSql += " SET"
                sSql += " ADMIN = " + dbCon.Val2SqlStr(CInt(m_VisibleSettingChangeEvent))
                sSql += " WHERE OBJECT = 'VisibleSettingChangeEvent'"
                iResult = dbCon.ExecuteSql(sSql)
                If iResult = 0 Then
                    sSql = "INSERT INTO M_RIGHTUSE (ADMIN, [OBJECT]) VALUES "
                    sSql += "(" + dbCon.Val2SqlStr(CInt(m_VisibleSettingChangeEvent))
                    sSql += " , 'VisibleSettingChangeEvent')"
                    dbCon.ExecuteSql(sSql)
                End If

                sSql = "UPDATE M_RIGHTUSE"
                sSql += " SET"
                sSql += " ADMIN = " + dbCon.Val2SqlStr(CInt(m_CanDeviceSensorChoice))
                sSql += " WHERE OBJECT = 'CanDeviceSensorChoice'"
                iResult = dbCon.ExecuteSql(sSql)
                If iResult = 0 Then
                    'レコード作成
                    sSql = "INSERT INTO M_RIGHTUSE (ADMIN, [OBJECT]) VALUES "
                    sSql += "(" + dbCon.Val2SqlStr(CInt(m_CanDeviceSensorChoice))
                    sSql += " , 'CanDeviceSensorChoice')"
                    dbCon.ExecuteSql(sSql)
                End If

                ' The commit happens before any file work, so a later cylinder-list failure still
                ' leaves the database changes saved.
                dbCon.CommitTrans()

                ' The list file path is derived the same way as in ReadSetting.
                sSettingFileName = Mid(m_IniFileName, 1, InStrRev(m_IniFileName, "\")) & CYLINDER_LIST_FILENAME

                '===== セットアップリストの読み込み処理 =====

                ini = New DockingE2.General.IniFile
                Try
                    ' 設定ファイルの存在チェック
                    If System.IO.File.Exists(sSettingFileName) = False Then
                        MakeCylinderListFile()
                        WriteIniFile()
                        WriteSetting = 0 : Exit Function
                    End If

                    i = 1
                    ' Uses the same numbered-key parse as ReadSetting. It replaces the in-memory
                    ' cylinder arrays with the file's contents, so values set through the Cylinder
                    ' and PartNo properties are not written to the list file by this method.
                    While True
                        sTmpCList = ini.ReadValueFromIniFile("Cylinder List", i, "", sSettingFileName)
                        If sTmpCList = "" Then Exit While

                        ReDim Preserve m_Cylinder(i - 1)
                        ReDim Preserve m_PartNo(i - 1)

                        m_Cylinder(i - 1) = Mid$(sTmpCList, 1, InStr(sTmpCList, ",") - 1)
                        m_PartNo(i - 1) = Mid$(sTmpCList, InStr(sTmpCList, ",") + 1)

                        i += 1
                    End While

                    ' Same empty-list check as ReadSetting: an array still Nothing throws here and
                    ' the Catch returns -2.
                    If m_Cylinder.Length = 0 Then WriteSetting = -2 : Exit Function

                Catch ex As Exception
                    g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
                    WriteSetting = -2
                    Exit Function
                End Try

                Try
                    ' CommonCylinderRead failures are logged and become -2, after the database
                    ' changes have been committed.
                    CommonCylinderRead()

                Catch ex As Exception
                    g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
                    WriteSetting = -2
                    Exit Function
                End Try

            Catch ex As Exception
                ' Any exception that escapes the inner blocks, including one from the SQL
                ' statements, is logged, the transaction is rolled back and the result is -1.
                g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
                ' 失敗
                dbCon.RollbackTrans()
                WriteSetting = -1
                Exit Function
            End Try

        Finally
            ' Runs on every exit path above, including the Exit Function returns inside the Try.
            If dbCon IsNot Nothing Then dbCon.Disconnect()
        End Try

        ' Reached only when every step above succeeded; the INI file is written after the
        ' connection has been closed.
        WriteIniFile()

        WriteSetting = 0

    End Function

    '   内容    設定ファイルに書き込む
    '   引数	    そのまま
    '   戻り値	なし
    '   備考
    '   作成	    2008/02/20
    '   更新履歴
    '   1.00	変更申請No1.48で仕様変更に伴い、通信速度の設定を追加ネゴシエイトの設定を削除
    '   1.01	message36を加筆
    Private Sub WriteIniFile()
        '変数宣言
        Dim ini As DockingE2.General.IniFile

        ' Writes every scalar setting to the main INI file, under the sections and keys that
        ' ReadSetting reads. It touches neither the cylinder list nor CommonCylinder.ini.
        ini = New DockingE2.General.IniFile
        '========== Communication ==========
        ini.WriteValueToIniFile("Communication", "TimeOutA", m_TimeOutA, m_IniFileName)
        ini.WriteValueToIniFile("Communication", "TimeOutB", m_TimeOutB, m_IniFileName)
        '============ Database =============
        ini.WriteValueToIniFile("DatabaseLocation", "DataLocation", m_DataLocation, m_IniFileName)
        '=========== USER DATA =============
        ini.WriteValueToIniFile("UserData", "LogoPath", m_UserLogoPath, m_IniFileName)
        '======== INTERVAL SETTING =========
        ini.WriteValueToIniFile("IntervalSetting", "DownLoadInterval", m_DownLoadInterval, m_IniFileName)
        '=========== DISPLAYSETTING ========
        ini.WriteValueToIniFile("DisplaySetting", "FontName", m_Font.Name, m_IniFileName)
        ' Font size is written as a Single, and ReadSetting parses it back with CSngComma.
        ini.WriteValueToIniFile("DisplaySetting", "FontSize", m_Font.Size, m_IniFileName)
        ini.WriteValueToIniFile("DisplaySetting", "CylinderWillExpireNotice", m_CylinderWillExpireNotice, m_IniFileName)
        ini.WriteValueToIniFile("DisplaySetting", "ReCalibrationNotice", m_ReCalibrationNotice, m_IniFileName)
        ' Colors are stored with ToArgb so that FromArgb in ReadSetting restores the same color,
        ' alpha included.
        ini.WriteValueToIniFile("DisplaySetting", "TrendColor1", m_TrendColor1.ToArgb, m_IniFileName)     ' 2008/05/06
        ini.WriteValueToIniFile("DisplaySetting", "TrendColor2", m_TrendColor2.ToArgb, m_IniFileName)     ' 2008/05/06
        ini.WriteValueToIniFile("DisplaySetting", "TrendColor3", m_TrendColor3.ToArgb, m_IniFileName)     ' 2008/05/06
        ini.WriteValueToIniFile("DisplaySetting", "TrendColor4", m_TrendColor4.ToArgb, m_IniFileName)     ' 2008/05/06
        ini.WriteValueToIniFile("DisplaySetting", "TrendColor5", m_TrendColor5.ToArgb, m_IniFileName)     ' 2008/05/06
        ini.WriteValueToIniFile("DisplaySetting", "TrendColor6", m_TrendColor6.ToArgb, m_IniFileName)     ' 2008/05/06
        ini.WriteValueToIniFile("DisplaySetting", "Printer", m_Printer, m_IniFileName)
        '======= PARAMETERSETTING ==========
        ini.WriteValueToIniFile("ParameterSetting", "AutoCalibrationEveryTime", m_AutoCalibrationEveryTime.ToString(), m_IniFileName)
        ini.WriteValueToIniFile("ParameterSetting", "AutoCalibration", m_AutoCalibration.ToString(), m_IniFileName)
        ini.WriteValueToIniFile("ParameterSetting", "AutoBumpTest", m_AutoBumpTest.ToString(), m_IniFileName)
        ini.WriteValueToIniFile("ParameterSetting", "AutoCalAllGas", m_AutoCalAllGas.ToString(), m_IniFileName)
        ini.WriteValueToIniFile("ParameterSetting", "AutoBumpAllGas", m_AutoBumpAllGas.ToString(), m_IniFileName)

        '>>>Monitor2 追加
        ini.WriteValueToIniFile("ParameterSetting", "FastBump", m_FastBump.ToString(), m_IniFileName)
        ini.WriteValueToIniFile("ParameterSetting", "DisplayH2_CO-H2onCalibrationGasSelection", m_DispH2_COminusH2.ToString(), m_IniFileName)
        '---/

        ini.WriteValueToIniFile("ParameterSetting", "CalibrationAfterTestFailure", m_CalibrationAfterTestFailure.ToString(), m_IniFileName)
        ini.WriteValueToIniFile("ParameterSetting", "ClearLogAfterStored", m_ClearLogAfterStored.ToString(), m_IniFileName)
        ini.WriteValueToIniFile("ParameterSetting", "WaitingTimeForAutoProcess", m_WaitingTimeForAutoProcess, m_IniFileName)
        ini.WriteValueToIniFile("ParameterSetting", "InquiryInterval", m_InquiryInterval, m_IniFileName)
        ini.WriteValueToIniFile("ParameterSetting", "WaitingTimeForAutoPowerOff", m_WaitingTimeForAutoPowerOff, m_IniFileName)

        '>>>Monitor2
        ini.WriteValueToIniFile("ParameterSetting", "WaitingTimeForAutoPowerOffAfterSuccess", m_WaitingTimeForAutoPowerOffAfterSuccess, m_IniFileName)           '>>> Add
        ini.WriteValueToIniFile("ParameterSetting", "AlarmCheckAfterBump", m_AlarmCheckAfterBump, m_IniFileName)
        ini.WriteValueToIniFile("ParameterSetting", "AlarmCheckAfterCalibration", m_AlarmCheckAfterCalibration, m_IniFileName)           '>>> Add
        '<<<
        ini.WriteValueToIniFile("ParameterSetting", "MaxRetry", m_MaxRetry, m_IniFileName)
        ini.WriteValueToIniFile("ParameterSetting", "MustReadLogs", m_MustReadLogs.ToString(), m_IniFileName)
        '------------------------------
        'デモ対応
        ini.WriteValueToIniFile("ParameterSetting", "CSALimit", m_CSA_Limit.ToString(), m_IniFileName)
        '------------------------------
        ini.WriteValueToIniFile("ParameterSetting", "FlowCheckStartTime", m_FlowCheckStartTime, m_IniFileName)
        ini.WriteValueToIniFile("ParameterSetting", "ValveOpenTimeAirCalibration", m_ValveOpenTimeAirCalibration, m_IniFileName)
        ini.WriteValueToIniFile("ParameterSetting", "ValveOpenTimeAirBumpTest", m_ValveOpenTimeAirBumpTest, m_IniFileName)
        ini.WriteValueToIniFile("ParameterSetting", "ValveOpenTimePurgeCalibration", m_ValveOpenTimePurgeCalibration, m_IniFileName)
        ini.WriteValueToIniFile("ParameterSetting", "ValveOpenTimePurgeBumpTest", m_ValveOpenTimePurgeBumpTest, m_IniFileName)
        ' Valve times and the threshold are written as Short text; ReadSetting converts them back
        ' on assignment.
        ini.WriteValueToIniFile("ParameterSetting", "ValveOpenTimeCalibration", m_ValveOpenTimeCalibration.ToString(), m_IniFileName)
        ini.WriteValueToIniFile("ParameterSetting", "ValveOpenTimeBumpTest", m_ValveOpenTimeBumpTest.ToString(), m_IniFileName)
        ini.WriteValueToIniFile("ParameterSetting", "VisibleManagementCode", m_VisibleManagementCode.ToString(), m_IniFileName)

        ini.WriteValueToIniFile("ParameterSetting", "MixGasType", m_MixGasType.ToString(), m_IniFileName)
        ini.WriteValueToIniFile("ParameterSetting", "BumpTestThreshold", m_BumpTestThreshold.ToString(), m_IniFileName)

        '>>> メール
        ini.WriteValueToIniFile("Email", "Enabled", m_SendEmail, m_IniFileName)
        ini.WriteValueToIniFile("Email", "OnlyFail", m_SendOnlyFail, m_IniFileName)
        ini.WriteValueToIniFile("Email", "SeverDomain", m_EmailSeverDomain, m_IniFileName)
        ini.WriteValueToIniFile("Email", "ServerIP", m_EmailServerIP, m_IniFileName)
        ini.WriteValueToIniFile("Email", "TimeZone", m_TimeZone, m_IniFileName)
        ini.WriteValueToIniFile("Email", "SendFrom", m_SendFrom, m_IniFileName)
        ini.WriteValueToIniFile("Email", "SendTo", m_SendTo, m_IniFileName)
        '<<<

        '======== LOGLIST ==========

        ini.WriteValueToIniFile("LogList", "LogListMode", m_LogListMode, m_IniFileName)
        ini.WriteValueToIniFile("LogList", "LogListRows", m_LogListRows, m_IniFileName)
        ini.WriteValueToIniFile("LogList", "LogListSaveFile", m_LogListSaveFile.ToString(), m_IniFileName)

        '=============== LAST==============
        ini.WriteValueToIniFile("Last", "Certificate", m_Certificate, m_IniFileName)
        ini.WriteValueToIniFile("Last", "CertificateAlign", m_CertificateAlign, m_IniFileName)

        ' Writes the version held in memory; MakeCylinderListVer1 also writes this key directly.
        ini.WriteValueToIniFile("Last", "CylinderListVersion", m_CylinderListVersion, m_IniFileName)

    End Sub

    '------------------------------------
    '       設定内容の複製
    '------------------------------------
    Public Function Clone() As Setting

        ' Builds the copy from g_Setting, the shared instance, not from this object. Each value
        ' goes through its property setter, so setter rules apply and ValueChanged fires on the
        ' new object.
        Dim s As New Setting(g_Setting.IniFileName)
        s.TimeOutA = g_Setting.TimeOutA
        s.TimeOutB = g_Setting.TimeOutB
        ' The DataLocation setter raises an error unless the path ends in .mdb, so a shared
        ' instance holding any other path makes Clone throw here.
        s.DataLocation = g_Setting.DataLocation
        s.DownLoadInterval = g_Setting.DownLoadInterval
        ' The Font is cloned so the copy and the original do not share one Font object.
        s.Font = CType(g_Setting.Font.Clone, System.Drawing.Font)
        s.CylinderWillExpireNotice = g_Setting.CylinderWillExpireNotice
        s.ReCalibrationNotice = g_Setting.ReCalibrationNotice
        s.TrendColor1 = g_Setting.TrendColor1
        s.TrendColor2 = g_Setting.TrendColor2
        s.TrendColor3 = g_Setting.TrendColor3
        s.TrendColor4 = g_Setting.TrendColor4
        s.TrendColor5 = g_Setting.TrendColor5
        s.TrendColor6 = g_Setting.TrendColor6
        s.Printer = g_Setting.Printer
        s.UserLogoPath = g_Setting.UserLogoPath
        ' DataTable.Copy duplicates both structure and rows, so edits to the copy's tables do not
        ' reach the original.
        s.DefaultAlarmSetting = g_Setting.DefaultAlarmSetting.Copy
        s.AlarmRefference = g_Setting.AlarmRefference.Copy
        s.AutoCalibration = g_Setting.AutoCalibration
        s.AutoCalibrationEveryTime = g_Setting.AutoCalibrationEveryTime
        s.AutoBumpTest = g_Setting.AutoBumpTest
        s.AutoCalAllGas = g_Setting.AutoCalAllGas
        s.AutoBumpAllGas = g_Setting.AutoBumpAllGas

        '>>>Monitor2 追加
        s.FastBump = g_Setting.FastBump
        s.DispH2_COminusH2 = g_Setting.DispH2_COminusH2
        '---/

        s.CalibrationAfterTestFailure = g_Setting.CalibrationAfterTestFailure
        s.ClearLogAfterStored = g_Setting.ClearLogAfterStored
        s.WaitingTimeForAutoProcess = g_Setting.WaitingTimeForAutoProcess
        s.InquiryInterval = g_Setting.InquiryInterval
        s.WaitingTimeForAutoPowerOff = g_Setting.WaitingTimeForAutoPowerOff

        '>>>Monitor2
        s.WaitingTimeForAutoPowerOffAfterSuccess = g_Setting.WaitingTimeForAutoPowerOffAfterSuccess
        s.AlarmCheckAfterBump = g_Setting.AlarmCheckAfterBump
        s.AlarmCheckAfterCalibration = g_Setting.AlarmCheckAfterCalibration
        '<<<
        s.MaxRetry = g_Setting.MaxRetry
        s.MustReadLogs = g_Setting.MustReadLogs
        '------------------------------
        'デモ対応
        s.CSA_Limit = g_Setting.CSA_Limit
        '------------------------------
        s.FlowCheckStartTime = g_Setting.FlowCheckStartTime
        ' The ValveOpenTime setters ignore out-of-range values, and the new object's fields start
        ' at 0. A source value below the minimum, such as an air calibration time of 10, therefore
        ' leaves the copy at 0.
        s.ValveOpenTimeAirCalibration = g_Setting.ValveOpenTimeAirCalibration
        s.ValveOpenTimeAirBumpTest = g_Setting.ValveOpenTimeAirBumpTest
        s.ValveOpenTimePurgeCalibration = g_Setting.ValveOpenTimePurgeCalibration
        s.ValveOpenTimePurgeBumpTest = g_Setting.ValveOpenTimePurgeBumpTest
        s.ValveOpenTimeCalibration = g_Setting.ValveOpenTimeCalibration
        s.ValveOpenTimeBumpTest = g_Setting.ValveOpenTimeBumpTest
        ' The MixGasType setter stores a value based on the culture, so the copy holds 1 under
        ' ja-JP and 0 otherwise, whatever the source held.
        s.MixGasType = g_Setting.MixGasType
        s.BumpTestThreshold = g_Setting.BumpTestThreshold
        s.VisibleManagementCode = g_Setting.VisibleManagementCode

        '>>> メール
        s.SendEmail = g_Setting.SendEmail
        s.SendOnlyFail = g_Setting.SendOnlyFail
        s.EmailServerIP = g_Setting.EmailServerIP
        ' The TimeZone getter recomputes the offset from the local clock, so the copy receives the
        ' current offset, not the stored text.
        s.TimeZone = g_Setting.TimeZone
        s.SendFrom = g_Setting.SendFrom
        s.SendTo = g_Setting.SendTo
        '<<< 

        s.Password = g_Setting.Password
        s.UserPassword = g_Setting.UserPassword
        s.MaintenancePassword = g_Setting.MaintenancePassword

        s.CanCradleParameterSetting = g_Setting.CanCradleParameterSetting
        s.CanDeviceParameterSetting = g_Setting.CanDeviceParameterSetting
        s.CanDeviceSensorSetting = g_Setting.CanDeviceSensorSetting
        s.CanCalibration = g_Setting.CanCalibration
        s.CanBumpTest = g_Setting.CanBumpTest
        s.CanAlarmCheck = g_Setting.CanAlarmCheck
        s.VisiblePowerEvent = g_Setting.VisiblePowerEvent
        s.VisibleSettingChangeEvent = g_Setting.VisibleSettingChangeEvent
        s.CanDeviceSensorChoice = g_Setting.CanDeviceSensorChoice
        s.frmLog_chkSerialNo = g_Setting.frmLog_chkSerialNo
        s.frmLog_chkStationID = g_Setting.frmLog_chkStationID
        s.frmLog_chkUserID = g_Setting.frmLog_chkUserID
        s.frmLog_rdbType = g_Setting.frmLog_rdbType

        '       前回のガスを保存  2008/3/7
        s.LastGas = g_Setting.LastGas
        s.LogListMode = g_Setting.LogListMode
        s.LogListRows = g_Setting.LogListRows
        s.LogListSaveFile = g_Setting.LogListSaveFile

        ' The last certificate values are copied through their plain properties, which do no
        ' checks.
        s.LastCertificateType = g_Setting.LastCertificateType
        s.LastCertificateAlign = g_Setting.LastCertificateAlign

        Return s
    End Function

    ''' <summary>
    ''' Raised by the setters of most settings after they store a value. The password, certificate,
    ''' IniFileName, IsModify, form-state, LastGas, log-list and cylinder setters do not raise it.
    ''' Range-checked setters skip it when they reject a value.
    ''' </summary>
    Public Event ValueChanged()

#Region "     Properties"
    ''' <summary>
    ''' Browsable(False) hides a property from the PropertyGrid; the localized attributes elsewhere
    ''' supply the category, description and default.
    ''' </summary>
    <Browsable(False)> _
    Public Property IniFileName() As String
        Get
            Return m_IniFileName
        End Get
        Set(ByVal value As String)
            m_IniFileName = value
        End Set
    End Property

    <Browsable(False)> _
    Public Property IsModify() As Boolean
        Get
            Return m_IsModify
        End Get
        Set(ByVal value As Boolean)
            m_IsModify = value
        End Set
    End Property

    ''' <summary>
    ''' Category attribute whose text is a message key. GetLocalizedString replaces the key with
    ''' text from g_ClsAppMessage the first time the category is requested.
    ''' </summary>
    Private Class LocalCategoryAttribute
        Inherits CategoryAttribute
        ' Methods
        Public Sub New(ByVal value As String)
            MyBase.New(value)
        End Sub

        ''' <summary>
        ''' The returned text becomes the category shown in the grid; if this returns Nothing,
        ''' CategoryAttribute falls back to the key itself.
        ''' </summary>
        Protected Overrides Function GetLocalizedString(ByVal value As String) As String
            Dim s As String
            s = g_ClsAppMessage.GetMessage(value)
            Return s
        End Function
    End Class

    ''' <summary>
    ''' Description attribute that stores a message key and looks up its text on every read of
    ''' Description.
    ''' </summary>
    Private Class LocalDescriptionAttribute
        Inherits DescriptionAttribute
        ' Methods
        Public Sub New(ByVal value As String)
            MyBase.New(value)
        End Sub

        ' Properties
        Public Overrides ReadOnly Property Description() As String
            Get
                Dim s As String
                ' DescriptionValue holds the key passed to the constructor, such as "Message506".
                s = g_ClsAppMessage.GetMessage(DescriptionValue)
                Return s
            End Get
        End Property

        ' Methods
        Public Overrides Function IsDefaultAttribute() As Boolean
            ' The local is never assigned, so this always returns False, the Boolean default.
            Dim bIsDefaultAttribute As Boolean
            Return bIsDefaultAttribute
        End Function
    End Class

#Region "<< 通信設定 >>"
    ''' <summary>
    ''' TimeOutA is a Single and TimeOutB a Short; both default to 3.
    ''' </summary>
    Protected m_TimeOutA As Single
    Protected m_TimeOutB As Short
    Private Const DEFAULT_TIMEOUT_A As Single = 3
    Private Const DEFAULT_TIMEOUT_B As Short = 3

    ' 通信のタイム・アウト
    <LocalDescriptionAttribute("Message506"), DefaultValue(3.0F), LocalCategoryAttribute("String501")> _
    Public Property TimeOutA() As Single
        Get
            Return m_TimeOutA
        End Get
        Set(ByVal value As Single)
            ' Zero or negative input becomes 0.1, so -2 stores 0.1 and 2.5 stores 2.5; Math.Abs
            ' then has only positive values to handle.
            If value <= 0 Then value = 0.1F
            m_TimeOutA = Math.Abs(value)
            RaiseEvent ValueChanged()
        End Set
    End Property

    <LocalCategoryAttribute("String501"), DefaultValue(3S), LocalDescriptionAttribute("Message507")> _
    Public Property TimeOutB() As Short
        Get
            Return m_TimeOutB
        End Get
        Set(ByVal value As Short)
            ' Values below 1 become 1, so 0 stores 1 and 4 stores 4.
            If value < 1 Then value = 1
            m_TimeOutB = Math.Abs(value)
            RaiseEvent ValueChanged()
        End Set
    End Property

    ''' <summary>
    ''' Offers the serial port names listed under HKLM\HARDWARE\DEVICEMAP\SERIALCOMM as the only
    ''' allowed choices.
    ''' </summary>
    Private Class PortConverter
        Inherits StringConverter
        Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function
        Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
            Dim i As Integer
            Dim result() As String = Nothing
            ' OpenSubKey returns Nothing when the key is absent; result then stays Nothing and the
            ' collection is built from it.
            Dim subKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("HARDWARE\DEVICEMAP\SERIALCOMM")
            If Not (subKey Is Nothing) Then
                Dim vnames() As String = subKey.GetValueNames()
                ReDim result(vnames.GetUpperBound(0))
                For i = 0 To (vnames.GetUpperBound(0))
                    ' The port name comes from each value's data, not from the value name.
                    result(i) = subKey.GetValue(vnames(i))
                Next i
                subKey.Close()
            End If
            Return New StandardValuesCollection(result)
        End Function
        ' GetPortVariables コード
        Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            ' True restricts the editor to the listed values.
            Return True
        End Function
        ' GetPortVariables コード
    End Class 'PortConverter

    ''' <summary>
    ''' Offers a fixed list of eight baud rates, from 2400 to 128000, as the only choices.
    ''' </summary>
    Private Class BaudrateConverter
        Inherits StringConverter
        ' Methods
        ' GetBaudRateVariables コード
        Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
            Dim baudrates(7) As Integer
            baudrates(0) = 2400
            baudrates(1) = 4800
            baudrates(2) = 9600
            baudrates(3) = 19200
            baudrates(4) = 38400
            baudrates(5) = 57600
            baudrates(6) = 115200
            baudrates(7) = 128000
            Return New StandardValuesCollection(baudrates)
        End Function

        ' GetBaudRateVariables コード
        Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class 'BaudrateConverter

    ''' <summary>
    ''' Offers three parity names as the only choices.
    ''' </summary>
    Private Class ParityConverter
        Inherits StringConverter
        ' Methods
        ' GetParityVariables コード
        Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
            Dim ParityNames(2) As String
            ParityNames(0) = "EVEN"
            ParityNames(1) = "ODD"
            ParityNames(2) = "NONE"
            Return New StandardValuesCollection(ParityNames)
        End Function

        Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function
        ' GetParityVariables コード
    End Class 'ParityConverter
#End Region

#Region "<< データベース >>"
    ''' <summary>
    ''' m_Certificate and m_CertificateAlign back LastCertificateType and LastCertificateAlign and
    ''' are stored under the INI section [Last].
    ''' </summary>
    Protected m_DataLocation As String
    Protected m_Certificate As String
    Protected m_CertificateAlign As Short
    Protected m_UserLogoPath As String

    <LocalDescriptionAttribute("Message511"), LocalCategoryAttribute("String502"), Browsable(False), _
     Editor(GetType(System.Windows.Forms.Design.ComponentEditorForm), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property DataLocation() As String
        Get
            Return m_DataLocation
        End Get
        Set(ByVal value As String)
            ' Only paths ending in .mdb, in any letter case, are accepted: "logs.MDB" passes,
            ' while "logs.accdb" raises error vbObjectError + 513 with the localized Message000
            ' text and leaves the field unchanged. Right on a string shorter than four characters
            ' returns the whole string, which then fails.
            If Right(value, 4).ToUpper <> ".MDB" Then
                Dim s As String = g_ClsAppMessage.GetMessage("Message000")
                Err.Raise(vbObjectError + 513, , s)
            End If
            m_DataLocation = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    <Browsable(False)> _
    Public Property UserLogoPath() As String
        Get
            Return m_UserLogoPath
        End Get
        Set(ByVal value As String)
            m_UserLogoPath = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    ''' <summary>
    ''' Lists the installed printers as the only choices for Printer.
    ''' </summary>
    Private Class PrinterConverter
        Inherits StringConverter
        ' Methods
        ' GetPrinterVariables コード
        Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
            Dim i As Integer
            ' Sized to InstalledPrinters.Count - 1, so with no printers the array is empty and the
            ' loop does not run.
            Dim Printers(Drawing.Printing.PrinterSettings.InstalledPrinters.Count - 1) As String

            For i = 0 To Printers.GetUpperBound(0)
                Printers(i) = Drawing.Printing.PrinterSettings.InstalledPrinters(i)
            Next i

            Return New StandardValuesCollection(Printers)
        End Function

        ' GetPrinterVariables コード
        Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class 'PrinterConverter

#End Region

#Region "<< インターバル設定 >>"
    Protected m_DownLoadInterval As Short
    Private Const DEFAULT_DOWNLOAD_INTERVAL As Short = 1

    <LocalDescriptionAttribute("Message523"), DefaultValue(1S), LocalCategoryAttribute("String503")> _
    Public Property DownLoadInterval() As Short
        Get
            Return m_DownLoadInterval
        End Get
        Set(ByVal value As Short)
            ' Clamped to 0..60: 75 stores 60 and -3 stores 0.
            If value < 0 Then
                value = 0
            ElseIf value > 60 Then
                value = 60
            End If
            m_DownLoadInterval = value
            RaiseEvent ValueChanged()
        End Set
    End Property
#End Region

#Region "<< 表示設定 >>"
    Protected m_Font As System.Drawing.Font
    Protected m_CylinderWillExpireNotice As Short
    Protected m_ReCalibrationNotice As Short
    Protected m_TrendColor1 As System.Drawing.Color
    Protected m_TrendColor2 As System.Drawing.Color
    Protected m_TrendColor3 As System.Drawing.Color
    Protected m_TrendColor4 As System.Drawing.Color
    Protected m_TrendColor5 As System.Drawing.Color
    Protected m_TrendColor6 As System.Drawing.Color
    Protected m_Printer As String
    Private Const DEFAULT_CYLINDER_WILL_EXPIRE_NOTICE As Short = 10
    Private Const DEFAULT_RECALIBRATION_NOTICE As Short = 10
    Private Const DEFAULT_TRENDCOLOR1_STRING As String = "Lime"
    Private Const DEFAULT_TRENDCOLOR2_STRING As String = "Blue"
    Private Const DEFAULT_TRENDCOLOR3_STRING As String = "Orange"
    Private Const DEFAULT_TRENDCOLOR4_STRING As String = "Red"
    Private Const DEFAULT_TRENDCOLOR5_STRING As String = "Violet"
    Private Const DEFAULT_LAST_CERTIFICATE As String = "pt-BR"
    Private Const DEFAULT_LAST_CERTIFICATE_ALIGN As Short = 0

    <LocalCategoryAttribute("String504"), LocalDescriptionAttribute("Message531")> _
    Public Property Font() As System.Drawing.Font
        Get
            Return m_Font
        End Get
        Set(ByVal value As System.Drawing.Font)
            ' Nothing is ignored, so m_Font is never cleared by this setter; WriteIniFile reads
            ' m_Font.Name and m_Font.Size.
            If value IsNot Nothing Then
                m_Font = value
                RaiseEvent ValueChanged()
            End If
        End Set
    End Property

    <LocalCategoryAttribute("String504"), DefaultValue(10S), LocalDescriptionAttribute("Message532")> _
    Public Property CylinderWillExpireNotice() As Short
        Get
            Return m_CylinderWillExpireNotice
        End Get
        Set(ByVal value As Short)
            ' Clamped to 1..180: 0 stores 1 and 200 stores 180.
            If value < 1 Then
                value = 1
            ElseIf value > 180 Then
                value = 180
            End If
            m_CylinderWillExpireNotice = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    <LocalCategoryAttribute("String504"), DefaultValue(10S), LocalDescriptionAttribute("Message533")> _
    Public Property ReCalibrationNotice() As Short
        Get
            Return m_ReCalibrationNotice
        End Get
        Set(ByVal value As Short)
            ' Values below 1 become 1; there is no upper limit.
            If value < 1 Then value = 1
            m_ReCalibrationNotice = Math.Abs(value)
            RaiseEvent ValueChanged()
        End Set
    End Property

    ''' <summary>
    ''' TypeConverter(PrinterConverter) makes the grid show a drop-down of the installed printers.
    ''' </summary>
    <LocalDescriptionAttribute("Message534"), LocalCategoryAttribute("String504"), TypeConverter(GetType(PrinterConverter))> _
    Public Property Printer() As String
        Get
            Return m_Printer
        End Get
        Set(ByVal value As String)
            m_Printer = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    ''' <summary>
    ''' The DefaultValue names match the DEFAULT_TRENDCOLOR constants that MakeIniFile uses.
    ''' </summary>
    <LocalDescriptionAttribute("Message535"), DefaultValue(GetType(System.Drawing.Color), "Lime"), LocalCategoryAttribute("String504")> _
    Public Property TrendColor1() As System.Drawing.Color
        Get
            Return m_TrendColor1
        End Get
        Set(ByVal value As System.Drawing.Color)
            m_TrendColor1 = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    <LocalDescriptionAttribute("Message536"), LocalCategoryAttribute("String504"), DefaultValue(GetType(System.Drawing.Color), "Blue")> _
    Public Property TrendColor2() As System.Drawing.Color
        Get
            Return m_TrendColor2
        End Get
        Set(ByVal value As System.Drawing.Color)
            m_TrendColor2 = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    <DefaultValue(GetType(System.Drawing.Color), "Orange"), LocalDescriptionAttribute("Message537"), LocalCategoryAttribute("String504")> _
    Public Property TrendColor3() As System.Drawing.Color
        Get
            Return m_TrendColor3
        End Get
        Set(ByVal value As System.Drawing.Color)
            m_TrendColor3 = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    <DefaultValue(GetType(System.Drawing.Color), "Red"), LocalCategoryAttribute("String504"), LocalDescriptionAttribute("Message538")> _
    Public Property TrendColor4() As System.Drawing.Color
        Get
            Return m_TrendColor4
        End Get
        Set(ByVal value As System.Drawing.Color)
            m_TrendColor4 = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    <DefaultValue(GetType(System.Drawing.Color), "Violet"), LocalCategoryAttribute("String504"), LocalDescriptionAttribute("Message539")> _
    Public Property TrendColor5() As System.Drawing.Color
        Get
            Return m_TrendColor5
        End Get
        Set(ByVal value As System.Drawing.Color)
            m_TrendColor5 = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    ''' <summary>
    ''' #E0E000 is the same color as the RGB(224, 224, 0) value that MakeIniFile assigns.
    ''' </summary>
    <LocalDescriptionAttribute("Message540"), LocalCategoryAttribute("String504"), DefaultValue(GetType(System.Drawing.Color), "#E0E000")> _
    Public Property TrendColor6() As System.Drawing.Color
        Get
            Return m_TrendColor6
        End Get
        Set(ByVal value As System.Drawing.Color)
            m_TrendColor6 = value
            RaiseEvent ValueChanged()
        End Set
    End Property

#End Region

#Region "<< パラメーター設定 >>"
    ''' <summary>
    ''' WithEvents lets m_DefaultAlarmSetting_ColumnChanged handle this table's ColumnChanged.
    ''' Assigning a new table through DefaultAlarmSetting moves the handler to that table.
    ''' </summary>
    Protected WithEvents m_DefaultAlarmSetting As DataTable = New DataTable
    Protected WithEvents m_AlarmRefference As DataTable = New DataTable
    Protected m_AutoCalibrationEveryTime As Boolean
    Protected m_AutoCalibration As Boolean
    Protected m_AutoBumpTest As Boolean
    Protected m_AutoCalAllGas As Boolean
    Protected m_AutoBumpAllGas As Boolean
    Protected m_CalibrationAfterTestFailure As Boolean
    Protected m_WaitingTimeForAutoProcess As Short
    Protected m_ClearLogAfterStored As Boolean
    Protected m_InquiryInterval As Short
    Protected m_WaitingTimeForAutoPowerOff As Integer
    Protected m_WaitingTimeForAutoPowerOffAfterSuccess As Integer
    Protected m_MaxRetry As Short
    Protected m_MustReadLogs As Boolean
    Protected m_AlarmCheckAfterBump As Boolean
    Protected m_AlarmCheckAfterCalibration As Boolean
    Protected m_FlowCheckStartTime As Short
    Protected m_ValveOpenTimeAirCalibration As Short
    Protected m_ValveOpenTimeAirBumpTest As Short
    Protected m_ValveOpenTimePurgeCalibration As Short
    Protected m_ValveOpenTimePurgeBumpTest As Short
    Protected m_ValveOpenTimeCalibration As Short
    Protected m_ValveOpenTimeBumpTest As Short
    Protected m_BumpTestThreshold As Short
    Protected m_MixGasType As Short
    Protected m_FastBump As Boolean
    Protected m_DispH2_COminusH2 As Boolean
    Protected m_CSA_Limit As Boolean
    Protected m_VisibleManagementCode As Boolean
    ''' <summary>
    ''' ReadSetting and WriteIniFile neither read nor write m_InitializeDisplayOrder.
    ''' </summary>
    Protected m_InitializeDisplayOrder As Boolean
    Protected m_CanCradleParameterSetting As Boolean

    <Browsable(False)> _
    Public Property DefaultAlarmSetting() As DataTable
        Get
            Return m_DefaultAlarmSetting
        End Get
        Set(ByVal value As DataTable)
            m_DefaultAlarmSetting = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    <Browsable(False)> _
    Public Property AlarmRefference() As DataTable
        Get
            Return m_AlarmRefference
        End Get
        Set(ByVal value As DataTable)
            m_AlarmRefference = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    <DefaultValue(False), LocalCategoryAttribute("String505"), LocalDescriptionAttribute("Message646")> _
    Public Property AutoCalibrationEveryTime() As Boolean
        Get
            Return m_AutoCalibrationEveryTime
        End Get
        Set(ByVal value As Boolean)
            m_AutoCalibrationEveryTime = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    '   次回Calibration日前日を過ぎたシリンダーを自動で選択する
    <LocalCategoryAttribute("String505"), DefaultValue(False), LocalDescriptionAttribute("Message541")> _
    Public Property AutoCalibration() As Boolean
        Get
            Return m_AutoCalibration
        End Get
        Set(ByVal value As Boolean)
            m_AutoCalibration = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    <LocalDescriptionAttribute("Message542"), LocalCategoryAttribute("String505"), DefaultValue(False)> _
    Public Property AutoBumpTest() As Boolean
        Get
            Return m_AutoBumpTest
        End Get
        Set(ByVal value As Boolean)
            m_AutoBumpTest = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    <LocalCategoryAttribute("String505"), LocalDescriptionAttribute("Message642"), DefaultValue(False)> _
    Public Property AutoCalAllGas() As Boolean
        Get
            Return m_AutoCalAllGas
        End Get
        Set(ByVal value As Boolean)
            m_AutoCalAllGas = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    <LocalCategoryAttribute("String505"), LocalDescriptionAttribute("Message643"), DefaultValue(False)> _
    Public Property AutoBumpAllGas() As Boolean
        Get
            Return m_AutoBumpAllGas
        End Get
        Set(ByVal value As Boolean)
            m_AutoBumpAllGas = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    <LocalCategoryAttribute("String505"), DefaultValue(True), LocalDescriptionAttribute("Message543")> _
    Public Property CalibrationAfterTestFailure() As Boolean
        Get
            Return m_CalibrationAfterTestFailure
        End Get
        Set(ByVal value As Boolean)
            m_CalibrationAfterTestFailure = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    <LocalDescriptionAttribute("Message613"), LocalCategoryAttribute("String505"), DefaultValue(False)> _
    Public Property ClearLogAfterStored() As Boolean
        Get
            Return m_ClearLogAfterStored
        End Get
        Set(ByVal value As Boolean)
            m_ClearLogAfterStored = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    <LocalDescriptionAttribute("Message544"), LocalCategoryAttribute("String505"), DefaultValue(60S)> _
    Public Property WaitingTimeForAutoProcess() As Short
        Get
            Return m_WaitingTimeForAutoProcess
        End Get
        Set(ByVal value As Short)
            ' Negative input is made positive, so -30 stores 30. Math.Abs of the Short value
            ' -32768 cannot be represented and throws OverflowException.
            m_WaitingTimeForAutoProcess = Math.Abs(value)
            RaiseEvent ValueChanged()
        End Set
    End Property

    <LocalCategoryAttribute("String505"), LocalDescriptionAttribute("Message545"), DefaultValue(10S)> _
    Public Property InquiryInterval() As Short
        Get
            Return m_InquiryInterval
        End Get
        Set(ByVal value As Short)
            ' Values below 1 store 1.
            If value < 1 Then
                m_InquiryInterval = 1
            Else
                m_InquiryInterval = value
            End If
            RaiseEvent ValueChanged()
        End Set
    End Property

    <LocalCategoryAttribute("String505"), LocalDescriptionAttribute("Message546"), DefaultValue(600)> _
    Public Property WaitingTimeForAutoPowerOff() As Integer
        Get
            Return m_WaitingTimeForAutoPowerOff
        End Get
        Set(ByVal value As Integer)
            ' Clamped to 0..86399, so 90000 stores 86399.
            If value < 0 Then
                value = 0
            ElseIf value > 86399 Then
                value = 86399
            End If
            m_WaitingTimeForAutoPowerOff = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    <DefaultValue(15), LocalCategoryAttribute("String505"), LocalDescriptionAttribute("Message629")> _
    Public Property WaitingTimeForAutoPowerOffAfterSuccess() As Integer
        Get
            Return m_WaitingTimeForAutoPowerOffAfterSuccess
        End Get
        Set(ByVal value As Integer)
            ' Same 0..86399 clamp as WaitingTimeForAutoPowerOff.
            If value < 0 Then
                value = 0
            ElseIf value > 86399 Then
                value = 86399
            End If
            m_WaitingTimeForAutoPowerOffAfterSuccess = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    <LocalCategoryAttribute("String505"), DefaultValue(True), LocalDescriptionAttribute("Message687")> _
    Public Property AlarmCheckAfterBump() As Boolean
        Get
            Return m_AlarmCheckAfterBump
        End Get
        Set(ByVal value As Boolean)
            m_AlarmCheckAfterBump = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    <DefaultValue(True), LocalCategoryAttribute("String505"), LocalDescriptionAttribute("Message686")> _
    Public Property AlarmCheckAfterCalibration() As Boolean
        Get
            Return m_AlarmCheckAfterCalibration
        End Get
        Set(ByVal value As Boolean)
            m_AlarmCheckAfterCalibration = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    <LocalDescriptionAttribute("Message547"), LocalCategoryAttribute("String505"), DefaultValue(5S)> _
    Public Property MaxRetry() As Short
        Get
            Return m_MaxRetry
        End Get
        Set(ByVal value As Short)
            ' Values below 1 become 1, so MaxRetry set here is at least 1.
            If value < 1 Then value = 1
            m_MaxRetry = Math.Abs(value)
            RaiseEvent ValueChanged()
        End Set
    End Property

    <LocalCategoryAttribute("String505"), DefaultValue(False), LocalDescriptionAttribute("Message549")> _
    Public Property MustReadLogs() As Boolean
        Get
            Return m_MustReadLogs
        End Get
        Set(ByVal value As Boolean)
            m_MustReadLogs = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    <DefaultValue(True), LocalDescriptionAttribute("Message645"), LocalCategoryAttribute("String505")> _
    Public Property FastBump() As Boolean
        Get
            Return m_FastBump
        End Get
        Set(ByVal value As Boolean)
            m_FastBump = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    <LocalCategoryAttribute("String505"), DefaultValue(False), LocalDescriptionAttribute("Message668")> _
    Public Property DispH2_COminusH2() As Boolean
        Get
            Return m_DispH2_COminusH2
        End Get
        Set(ByVal value As Boolean)
            m_DispH2_COminusH2 = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    <LocalDescriptionAttribute("Message623"), LocalCategoryAttribute("String505"), DefaultValue(False)> _
    Public Property CSA_Limit() As Boolean
        Get
            Return m_CSA_Limit
        End Get
        Set(ByVal value As Boolean)
            m_CSA_Limit = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    <Browsable(False)> _
    Public Property FlowCheckStartTime() As Short
        Get
            Return m_FlowCheckStartTime
        End Get
        Set(ByVal value As Short)
            ' Negative input is stored as its absolute value.
            m_FlowCheckStartTime = Math.Abs(value)
            RaiseEvent ValueChanged()
        End Set
    End Property

    <DefaultValue(15S), LocalDescriptionAttribute("Message558"), LocalCategoryAttribute("String505")> _
    Public Property ValveOpenTimeAirCalibration() As Short
        Get
            Return m_ValveOpenTimeAirCalibration
        End Get
        Set(ByVal value As Short)
            ' Values below 15 are ignored without an event, so setting 10 keeps the old value.
            If value >= 15 Then
                m_ValveOpenTimeAirCalibration = Math.Abs(value)
                RaiseEvent ValueChanged()
            End If
        End Set
    End Property

    <LocalDescriptionAttribute("Message558"), LocalCategoryAttribute("String505"), DefaultValue(15S)> _
    Public Property ValveOpenTimeAirBumpTest() As Short
        Get
            Return m_ValveOpenTimeAirBumpTest
        End Get
        Set(ByVal value As Short)
            If value >= 15 Then
                m_ValveOpenTimeAirBumpTest = Math.Abs(value)
                RaiseEvent ValueChanged()
            End If
        End Set
    End Property

    <LocalDescriptionAttribute("Message674"), LocalCategoryAttribute("String505"), DefaultValue(15S)> _
    Public Property ValveOpenTimePurgeCalibration() As Short
        Get
            Return m_ValveOpenTimePurgeCalibration
        End Get
        Set(ByVal value As Short)
            ' Only 5..180 is accepted; other values are dropped without an event.
            If value >= 5 And value <= 180 Then
                m_ValveOpenTimePurgeCalibration = Math.Abs(value)
                RaiseEvent ValueChanged()
            End If
        End Set
    End Property

    <LocalCategoryAttribute("String505"), DefaultValue(15S), LocalDescriptionAttribute("Message674")> _
    Public Property ValveOpenTimePurgeBumpTest() As Short
        Get
            Return m_ValveOpenTimePurgeBumpTest
        End Get
        Set(ByVal value As Short)
            If value >= 5 And value <= 180 Then
                m_ValveOpenTimePurgeBumpTest = Math.Abs(value)
                RaiseEvent ValueChanged()
            End If
        End Set
    End Property

    <DefaultValue(60S), LocalDescriptionAttribute("Message564"), LocalCategoryAttribute("String505")> _
    Public Property ValveOpenTimeCalibration() As Short
        Get
            Return m_ValveOpenTimeCalibration
        End Get
        Set(ByVal value As Short)
            ' Only 20..120 is accepted, which covers the 20 to 120 choices in CalTimeConverter and
            ' BumpTimeConverter; other values are dropped.
            If value >= 20 AndAlso value <= 120 Then
                m_ValveOpenTimeCalibration = Math.Abs(value)
                RaiseEvent ValueChanged()
            End If
        End Set
    End Property

    <LocalDescriptionAttribute("Message565"), DefaultValue(25S), LocalCategoryAttribute("String505")> _
    Public Property ValveOpenTimeBumpTest() As Short
        Get
            Return m_ValveOpenTimeBumpTest
        End Get
        Set(ByVal value As Short)
            If value >= 20 AndAlso value <= 120 Then
                m_ValveOpenTimeBumpTest = Math.Abs(value)
                RaiseEvent ValueChanged()
            End If
        End Set
    End Property

    <Browsable(False)> _
    Public Property MixGasType() As Short
        Get
            ' The getter overwrites the field from curCul on every read: 1 for ja-JP, otherwise 0.
            If curCul = "ja-JP" Then
                m_MixGasType = 1
            Else
                m_MixGasType = 0
            End If
            Return m_MixGasType
        End Get
        Set(ByVal value As Short)
            ' The argument must be 0 or 1, but the stored value still comes from curCul, not from
            ' the argument. Any other argument changes nothing and raises no event.
            If value = 0 Or value = 1 Then
                If curCul = "ja-JP" Then
                    m_MixGasType = 1
                Else
                    m_MixGasType = 0
                End If
                RaiseEvent ValueChanged()
            End If
        End Set
    End Property

    <LocalCategoryAttribute("String505"), DefaultValue(50S), LocalDescriptionAttribute("Message622")> _
    Public Property BumpTestThreshold() As Short
        Get
            Return m_BumpTestThreshold
        End Get
        Set(ByVal value As Short)
            ' Only 10..THRESHOLD_MAX (50) is accepted; 60 or 5 is ignored.
            If value >= 10 And value <= THRESHOLD_MAX Then
                m_BumpTestThreshold = Math.Abs(value)
                RaiseEvent ValueChanged()
            End If
        End Set
    End Property

    <LocalCategoryAttribute("String505"), DefaultValue(False), LocalDescriptionAttribute("Message630")> _
    Public Property InitializeDisplayOrder() As Boolean
        Get
            Return m_InitializeDisplayOrder
        End Get
        Set(ByVal value As Boolean)
            m_InitializeDisplayOrder = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    ''' <summary>
    ''' Offers two fixed labels as the only choices.
    ''' </summary>
    Private Class BumpTestTypeConverter
        Inherits StringConverter
        ' Methods
        Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function
        Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
            Dim BumpTestTypes(1) As String
            BumpTestTypes(0) = "Alaram Check"
            BumpTestTypes(1) = "Accuracy Check"
            Return New StandardValuesCollection(BumpTestTypes)
        End Function
        Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function

    End Class 'BumpTestTypeConverter

    ''' <summary>
    ''' Offers the fixed valve times 20, 25, 30, 45, 60, 90 and 120 as strings.
    ''' </summary>
    Private Class BumpTimeConverter
        Inherits StringConverter
        ' Methods
        ' GetValveOpenTimeBumptestVariables コード
        Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function
        Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
            Dim values(6) As String
            values(0) = "20"
            values(1) = "25"
            values(2) = "30"
            values(3) = "45"
            values(4) = "60"
            values(5) = "90"
            values(6) = "120"
            Return New StandardValuesCollection(values)
        End Function
        ' GetValveOpenTimeBumptestVariables コード
        Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class 'BumpTimeConverter

    ''' <summary>
    ''' Offers the same seven choices as BumpTimeConverter.
    ''' </summary>
    Private Class CalTimeConverter
        Inherits StringConverter
        ' Methods
        ' GetValveOpenTimeBumptestVariables コード
        Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function
        Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
            Dim values(6) As String
            values(0) = "20"
            values(1) = "25"
            values(2) = "30"
            values(3) = "45"
            values(4) = "60"
            values(5) = "90"
            values(6) = "120"
            Return New StandardValuesCollection(values)
        End Function
        ' GetValveOpenTimeBumptestVariables コード
        Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class 'CalTimeConverter
#End Region

#Region "<< 一般設定 >>"
    ''' <summary>
    ''' Holds twelve common cylinder slots (0..11), six gas slots for each in m_CommonCylinderGas,
    ''' and four inlet values. CommonCylinderRead fills them and CommonCylinderWrite saves them.
    ''' </summary>
    Protected m_CommonCylinder(11) As SDMBASE.StructureCylinder
    Protected m_CommonCylinderGas(11, 5) As SDMBASE.strCylinderGas
    Protected m_CommonInlet(3) As Integer
    ''' <summary>
    ''' Form-state values default to True and to an empty group name; the INI read and write here do
    ''' not include them.
    ''' </summary>
    Protected m_frmNetwork_chkTest As Boolean = True
    Protected m_frmNetwork_chkLog As Boolean = True
    Protected m_frmNetwork_AddGrourp As String = ""
    Protected m_SendEmail As Boolean
    Protected m_SendOnlyFail As Boolean
    Protected m_EmailSeverDomain As String
    Protected m_EmailServerIP As String
    Protected m_TimeZone As String
    Protected m_SendFrom As String
    Protected m_SendTo As String
    Private Const DEFAULT_SEND_EMAIL As Boolean = False
    Private Const DEFAULT_SEND_ONLY_FAIL As Boolean = False
    Private Const DEFAULT_EMAIL_SERVER_IP As String = "0.0.0.0"
    Private Const DEFAULT_SEND_TO As String = ""
    Private Const DEFAULT_SEND_FROM As String = ""
    Private Const DEFAULT_INITIALIZE_DISPLAY_ORDER As Boolean = False
    Private Const DEFAULT_MIXGASTYPE As Short = 0
    Private Const DEFAULT_SHISDRY As Short = 0
    Private Const DEFAULT_FONT_SIZE As Single = 11.25
    Private Const DEFAULT_AUTO_CALIBRATION_EVERY_TIME As Boolean = False
    Private Const DEFAULT_AUTO_CALIBRATION As Boolean = False
    Private Const DEFAULT_AUTO_BUMP_TEST As Boolean = False
    Private Const DEFAULT_AUTO_CAL_ALL_GAS As Boolean = False
    Private Const DEFAULT_AUTO_BUMP_ALL_GAS As Boolean = False
    Private Const DEFAULT_CALIBRATION_AFTER_TEST_FAILURE As Boolean = True
    Private Const DEFAULT_CLEAR_LOG_AFTER_STORED As Boolean = False
    Private Const DEFAULT_WAITING_TIME_FOR_AUTO_PROCESS As Short = 60
    Private Const DEFAULT_INQUIRY_INTERVAL As Short = 10
    Private Const DEFAULT_WAITING_TIME_FOR_AUTO_POWER_OFF As Integer = 600
    Private Const DEFAULT_WAITING_TIME_FOR_AUTO_POWER_OFF_AFTER_SUCCESS As Integer = 15
    Private Const DEFAULT_ALARM_CHECK_AFTER_BUMP As Boolean = True
    Private Const DEFAULT_ALARM_CHECK_AFTER_CALIBRATION As Boolean = True
    Private Const DEFAULT_MAX_RETRY As Short = 5
    Private Const DEFAULT_MUST_READ_LOGS As Boolean = False
    Private Const DEFAULT_CSA_LIMIT As Boolean = False
    Private Const DEFAULT_FAST_BUMP As Boolean = True
    Private Const DEFAULT_DISPH2_COMINUSH2 As Boolean = False
    Private Const DEFAULT_FLOW_CHECK_START_TIME As Short = 5
    Private Const DEFAULT_VALVE_OPEN_TIME_AIR_CALIBRATION As Short = 15
    Private Const DEFAULT_VALVE_OPEN_TIME_AIR_BUMP_TEST As Short = 15
    Private Const DEFAULT_VALVE_OPEN_TIME_PURGE_CALIBRATION As Short = 15
    Private Const DEFAULT_VALVE_OPEN_TIME_PURGE_BUMP_TEST As Short = 15
    Private Const DEFAULT_VALVE_OPEN_TIME_CALIBRATION As Short = 60
    Private Const DEFAULT_VALVE_OPEN_TIME_BUMP_TEST As Short = 25
    Private Const DEFAULT_BUMP_TEST_THRESHOLD As Short = 50
    Private Const DEFAULT_VIEW_EVENT_IN_ALARAM_TREND As Boolean = False
    Private Const DEFAULT_VISIBLE_MANAGEMENT_CODE As Boolean = False

    <LocalDescriptionAttribute("Message675"), DefaultValue(False), LocalCategoryAttribute("String523")> _
    Public Property SendEmail() As Boolean
        Get
            Return m_SendEmail
        End Get
        Set(ByVal value As Boolean)
            m_SendEmail = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    <LocalDescriptionAttribute("Message677"), DefaultValue(False), LocalCategoryAttribute("String523")> _
    Public Property SendOnlyFail() As Boolean
        Get
            Return m_SendOnlyFail
        End Get
        Set(ByVal value As Boolean)
            m_SendOnlyFail = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    <LocalDescriptionAttribute("Message679"), LocalCategoryAttribute("String523"), DefaultValue("0.0.0.0")> _
    Public Property EmailServerIP() As String
        Get
            Return m_EmailServerIP
        End Get
        Set(ByVal value As String)
            m_EmailServerIP = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    ''' <summary>
    ''' The getter rebuilds the value from the local UTC offset on each read and stores it in
    ''' m_TimeZone. This replaces any value assigned through the setter or read from the file.
    ''' </summary>
    <Browsable(False)> _
    Public Property TimeZone() As String
        Get
            Dim be As TimeZoneInfo = TimeZoneInfo.Local
            m_TimeZone = be.GetUtcOffset(Now).ToString.Replace(":", "")
            If Mid(m_TimeZone, 1, 1) <> "-" Then m_TimeZone = "+" + m_TimeZone
            ' Mid keeps the sign plus HHMM: "+090000" becomes "+0900", "-050000" becomes "-0500",
            ' and a zero offset gives "+0000".
            Return Mid(m_TimeZone, 1, 5)
        End Get
        Set(ByVal value As String)
            m_TimeZone = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    <DefaultValue(""), LocalDescriptionAttribute("Message676"), LocalCategoryAttribute("String523")> _
    Public Property SendFrom() As String
        Get
            Return m_SendFrom
        End Get
        Set(ByVal value As String)
            m_SendFrom = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    <LocalDescriptionAttribute("Message681"), DefaultValue(""), LocalCategoryAttribute("String523")> _
    Public Property SendTo() As String
        Get
            Return m_SendTo
        End Get
        Set(ByVal value As String)
            m_SendTo = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    <LocalDescriptionAttribute("Message550"), DefaultValue(False), LocalCategoryAttribute("String505")> _
    Public Property VisibleManagementCode() As Boolean
        Get
            Return m_VisibleManagementCode
        End Get
        Set(ByVal value As Boolean)
            m_VisibleManagementCode = value
            RaiseEvent ValueChanged()
        End Set
    End Property

#End Region

#Region "<< 権限設定 >>"
    Protected m_Password As String
    Protected m_UserPassword As String
    Protected m_MaintenancePassword As String
    Protected m_CanDeviceParameterSetting As Boolean
    Protected m_CanDeviceSensorSetting As Boolean
    Protected m_CanCalibration As Boolean
    Protected m_CanBumpTest As Boolean
    Protected m_CanAlarmCheck As Boolean
    Protected m_VisiblePowerEvent As Boolean
    Protected m_CanDeviceSensorChoice As Boolean
    Protected m_VisibleSettingChangeEvent As Boolean
    Private Const DEFAULT_CAN_CRADLE_EDIT As Boolean = True
    Private Const DEFAULT_CAN_DEVICE_PARAMETER_SETTING As Boolean = True
    Private Const DEFAULT_CAN_DEVICE_SENSOR_SETTING As Boolean = True
    Private Const DEFAULT_CAN_CALIBRATION As Boolean = True
    Private Const DEFAULT_CAN_BUMP_TEST As Boolean = True
    Private Const DEFAULT_CAN_ALARM_CHECK As Boolean = True
    Private Const DEFAULT_VISIBLE_POWER_EVENT As Boolean = False
    Private Const DEFAULT_CAN_DEVICE_SENSOR_CHOICE As Boolean = False
    Private Const DEFAULT_VISIBLE_SETTING_CHANGE_EVENT As Boolean = False
    Protected m_frmLog_chkSerialNo As Boolean
    Protected m_frmLog_chkStationID As Boolean
    Protected m_frmLog_chkUserID As Boolean
    Protected m_frmLog_rdbType As Boolean
    Private Const DEFAULT_FRMLOG_CHKSERIALNO As Boolean = True
    Private Const DEFAULT_FRMLOG_CHKSTATIONID As Boolean = False
    Private Const DEFAULT_FRMLOG_CHKUSERID As Boolean = False
    Private Const DEFAULT_FRMLOG_RDBTYPE As Boolean = False

    ''' <summary>
    ''' The passwords are Browsable(False) and their setters raise no ValueChanged; WriteSetting
    ''' stores them in M_RIGHTUSE.
    ''' </summary>
    <Browsable(False)> _
    Public Property Password() As String
        Get
            Return m_Password
        End Get
        Set(ByVal value As String)
            m_Password = value
        End Set
    End Property

    <Browsable(False)> _
    Public Property UserPassword() As String
        Get
            Return m_UserPassword
        End Get
        Set(ByVal value As String)
            m_UserPassword = value
        End Set
    End Property

    <Browsable(False)> _
    Public Property MaintenancePassword() As String
        Get
            Return m_MaintenancePassword
        End Get
        Set(ByVal value As String)
            m_MaintenancePassword = value
        End Set
    End Property

    ''' <summary>
    ''' LastCertificateType and LastCertificateAlign expose the [Last] Certificate values that are
    ''' read from and written to the INI file.
    ''' </summary>
    <Browsable(False)> _
    Public Property LastCertificateType() As String
        Get
            Return m_Certificate
        End Get
        Set(ByVal value As String)
            m_Certificate = value
        End Set
    End Property

    <Browsable(False)> _
    Public Property LastCertificateAlign() As Short
        Get
            Return m_CertificateAlign
        End Get
        Set(ByVal value As Short)
            m_CertificateAlign = value
        End Set
    End Property

    <LocalCategoryAttribute("String506"), LocalDescriptionAttribute("Message597"), DefaultValue(False)> _
    Public Property CanDeviceSensorChoice() As Boolean
        Get
            Return m_CanDeviceSensorChoice
        End Get
        Set(ByVal value As Boolean)
            m_CanDeviceSensorChoice = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    <LocalDescriptionAttribute("Message667"), LocalCategoryAttribute("String506"), DefaultValue(True)> _
    Public Property CanCradleParameterSetting() As Boolean
        Get
            Return m_CanCradleParameterSetting
        End Get
        Set(ByVal value As Boolean)
            m_CanCradleParameterSetting = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    <LocalDescriptionAttribute("Message553"), LocalCategoryAttribute("String506"), DefaultValue(True)> _
    Public Property CanDeviceParameterSetting() As Boolean
        Get
            Return m_CanDeviceParameterSetting
        End Get
        Set(ByVal value As Boolean)
            ' Setting either device right sets both fields, so after a set through either property
            ' CanDeviceParameterSetting and CanDeviceSensorSetting are equal.
            m_CanDeviceParameterSetting = value
            m_CanDeviceSensorSetting = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    <Browsable(False), DefaultValue(True), LocalCategoryAttribute("String506"), LocalDescriptionAttribute("Message554")> _
    Public Property CanDeviceSensorSetting() As Boolean
        Get
            Return m_CanDeviceSensorSetting
        End Get
        Set(ByVal value As Boolean)
            ' Mirrors CanDeviceParameterSetting so the two rights move together.
            m_CanDeviceSensorSetting = value
            m_CanDeviceParameterSetting = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    <LocalDescriptionAttribute("Message555"), DefaultValue(True), LocalCategoryAttribute("String506")> _
    Public Property CanCalibration() As Boolean
        Get
            Return m_CanCalibration
        End Get
        Set(ByVal value As Boolean)
            m_CanCalibration = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    <LocalCategoryAttribute("String506"), DefaultValue(True), LocalDescriptionAttribute("Message556")> _
    Public Property CanBumpTest() As Boolean
        Get
            Return m_CanBumpTest
        End Get
        Set(ByVal value As Boolean)
            m_CanBumpTest = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    <Browsable(False)> _
    Public Property CanAlarmCheck() As Boolean
        Get
            Return m_CanAlarmCheck
        End Get
        Set(ByVal value As Boolean)
            m_CanAlarmCheck = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    <DefaultValue(False), LocalDescriptionAttribute("Message557"), LocalCategoryAttribute("String506")> _
    Public Property VisiblePowerEvent() As Boolean
        Get
            Return m_VisiblePowerEvent
        End Get
        Set(ByVal value As Boolean)
            m_VisiblePowerEvent = value
            RaiseEvent ValueChanged()
        End Set
    End Property

    <LocalCategoryAttribute("String506"), LocalDescriptionAttribute("Message660"), DefaultValue(False)> _
    Public Property VisibleSettingChangeEvent() As Boolean
        Get
            Return m_VisibleSettingChangeEvent
        End Get
        Set(ByVal value As Boolean)
            m_VisibleSettingChangeEvent = value
            RaiseEvent ValueChanged()
        End Set
    End Property

#End Region

#Region "<< 追加 >>"
    Protected m_LastGas As String
    Protected m_LogListMode As Integer
    Protected m_LogListRows As Integer
    Protected m_LogListSaveFile As Boolean
    Private Const DEFAULT_LOGLISTMODE As Integer = 1
    Private Const DEFAULT_LOGLISTROWS_SETTING As Integer = 1000
    Private Const DEFAULT_LOGLISTSAVEFILE As Boolean = True

    <Browsable(False)> _
    Public Property frmNetwork_chkTest() As Boolean
        Get
            Return m_frmNetwork_chkTest
        End Get
        Set(ByVal value As Boolean)
            m_frmNetwork_chkTest = value
        End Set
    End Property

    <Browsable(False)> _
    Public Property frmNetwork_chkLog() As Boolean
        Get
            Return m_frmNetwork_chkLog
        End Get
        Set(ByVal value As Boolean)
            m_frmNetwork_chkLog = value
        End Set
    End Property

    <Browsable(False)> _
    Public Property frmNetwork_AddGrourp() As String
        Get
            Return m_frmNetwork_AddGrourp
        End Get
        Set(ByVal value As String)
            m_frmNetwork_AddGrourp = value
        End Set
    End Property

    <Browsable(False)> _
    Public Property frmLog_chkSerialNo() As Boolean
        Get
            Return m_frmLog_chkSerialNo
        End Get
        Set(ByVal value As Boolean)
            m_frmLog_chkSerialNo = value
        End Set
    End Property

    <Browsable(False)> _
    Public Property frmLog_chkStationID() As Boolean
        Get
            Return m_frmLog_chkStationID
        End Get
        Set(ByVal value As Boolean)
            m_frmLog_chkStationID = value
        End Set
    End Property

    <Browsable(False)> _
    Public Property frmLog_chkUserID() As Boolean
        Get
            Return m_frmLog_chkUserID
        End Get
        Set(ByVal value As Boolean)
            m_frmLog_chkUserID = value
        End Set
    End Property

    <Browsable(False)> _
    Public Property frmLog_rdbType() As Boolean
        Get
            Return m_frmLog_rdbType
        End Get
        Set(ByVal value As Boolean)
            m_frmLog_rdbType = value
        End Set
    End Property

    <Browsable(False)> _
    Public Property LastGas() As String
        Get
            Return m_LastGas
        End Get
        Set(ByVal value As String)
            m_LastGas = value
        End Set
    End Property

    <Browsable(False)> _
    Public Property LogListMode() As Integer
        Get
            Return m_LogListMode
        End Get
        Set(ByVal value As Integer)
            m_LogListMode = value
        End Set
    End Property

    <Browsable(False)> _
    Public Property LogListRows() As Integer
        Get
            Return m_LogListRows
        End Get
        Set(ByVal value As Integer)
            m_LogListRows = value
        End Set
    End Property

    <Browsable(False)> _
    Public Property LogListSaveFile() As Boolean
        Get
            Return m_LogListSaveFile
        End Get
        Set(ByVal value As Boolean)
            m_LogListSaveFile = value
        End Set
    End Property

    ''' <summary>
    ''' Throws NullReferenceException while no cylinder list has been loaded, because m_Cylinder is
    ''' still Nothing.
    ''' </summary>
    <Browsable(False)> _
    Public ReadOnly Property CylinderCount() As Integer
        Get
            Return m_Cylinder.Length
        End Get
    End Property

    ''' <summary>
    ''' Default property: setting(i) reads the cylinder name at zero-based index i, which pairs with
    ''' PartNo(i).
    ''' </summary>
    <Browsable(False)> _
    Default Public Property Cylinder(ByVal index As Integer) As String
        Get
            Return m_Cylinder(index)
        End Get
        Set(ByVal value As String)
            m_Cylinder(index) = value
        End Set
    End Property

    Public Property PartNo(ByVal index As Integer) As String
        Get
            Return m_PartNo(index)
        End Get
        Set(ByVal Value As String)
            m_PartNo(index) = Value
        End Set
    End Property

#End Region

#Region "<<< Monitor2 追加用 >>>"

    ' does and alarm change
    Public Event DefaultAlarmSettingValueChanged(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)

    ''' <summary>
    ''' THRESHOLD_MAX is the upper bound in the BumpTestThreshold setter and the value that
    ''' MakeIniFile writes.
    ''' </summary>
    Public Const THRESHOLD_MIN As Integer = 20
    Public Const THRESHOLD_MAX As Integer = 50

    ''' <summary>
    ''' Forwards each column change in the default alarm table to DefaultAlarmSettingValueChanged,
    ''' passing the original sender and arguments.
    ''' </summary>
    Private Sub m_DefaultAlarmSetting_ColumnChanged(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs) Handles m_DefaultAlarmSetting.ColumnChanged
        RaiseEvent DefaultAlarmSettingValueChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Valid indexes are 0..11; any other index throws IndexOutOfRangeException.
    ''' </summary>
    Public Property CommonCylinder(ByVal idx As Integer) As SDMBASE.StructureCylinder
        Get
            Return m_CommonCylinder(idx)
        End Get
        Set(ByVal Value As SDMBASE.StructureCylinder)
            m_CommonCylinder(idx) = Value
        End Set
    End Property

    ''' <summary>
    ''' cidx ranges over 0..11 and gidx over 0..5.
    ''' </summary>
    Public Property CommonCylinderGas(ByVal cidx As Integer, ByVal gidx As Integer) As SDMBASE.strCylinderGas
        Get
            Return m_CommonCylinderGas(cidx, gidx)
        End Get
        Set(ByVal Value As SDMBASE.strCylinderGas)
            m_CommonCylinderGas(cidx, gidx) = Value
        End Set
    End Property

    Public Property CommonInlet(ByVal idx As Integer) As Integer
        Get
            Return m_CommonInlet(idx)
        End Get
        Set(ByVal Value As Integer)
            m_CommonInlet(idx) = Value
        End Set
    End Property

    ''' <summary>
    ''' Loads CommonCylinder.ini, creating it from the embedded resource first when it is missing.
    ''' Fills 12 cylinder slots, 72 gas slots and 4 inlet values. ReadSetting and WriteSetting call
    ''' it inside Try blocks that turn any exception into -2.
    ''' </summary>
    Public Sub CommonCylinderRead()
        Dim ini As DockingE2.General.IniFile = New DockingE2.General.IniFile
        Dim fpath As String = Mid(m_IniFileName, 1, InStrRev(m_IniFileName, "\")) & COMMON_CYLINDER_FILENAME
        Dim sLine As String
        Dim cylItems() As String
        Dim i As Integer
        Dim c As Integer
        Dim gasItems() As String
        Dim n As Integer

        ' Creating the file first means the reads below find real content on a first run.
        If System.IO.File.Exists(fpath) = False Then MakeCommonCylinderFile()

        For i = 0 To 11
            sLine = ini.ReadValueFromIniFile("Cylinder", i + 1, "", fpath)
            ' The line is split on tabs; a line with fewer than 15 fields makes the later
            ' cylItems(14) access throw.
            cylItems = Split(sLine, vbTab)
            ' An empty or missing line becomes a placeholder cylinder: name "---", date
            ' 2099/12/31, flags "False" and zeros for the numeric fields.
            If sLine = "" Then
                ReDim cylItems(14)
                cylItems(0) = "---"
                cylItems(1) = ""
                cylItems(2) = ""
                cylItems(3) = "2099/12/31"
                cylItems(4) = "False"
                cylItems(5) = "False"
                cylItems(6) = 0
                cylItems(7) = 0
                cylItems(8) = 0
                cylItems(9) = 0
                cylItems(10) = 0
                cylItems(11) = 0
                cylItems(12) = "False"
                cylItems(13) = 0
                cylItems(14) = 0
            End If
            With m_CommonCylinder(i)
                ' "---" marks a blank name on disk and is turned back into an empty string.
                .CylinderName = IIf(cylItems(0) = "---", "", cylItems(0))
                .PNo = cylItems(1)
                .SNo = cylItems(2)
                .YYYMMDD = cylItems(3)
                .valid = cylItems(4)
                .RealGas = cylItems(5)
                .AirFlush = cylItems(6)
                .AirPurge = cylItems(7)
                .BumpGasSuction = cylItems(8)
                .CalGasSuction = cylItems(9)
                .GasRetentionSuction = cylItems(10)
                .GasResidenceTime = cylItems(11)
                .SH = cylItems(12)
                .SHupperlimit = cylItems(13)
                .SHunderlimit = cylItems(14)
            End With
        Next

        For c = 0 To 11
            For n = 0 To 5
                sLine = ini.ReadValueFromIniFile("CylinderGas" & c + 1, n + 1, "", fpath)
                ' A gas line holds name, concentration, unit and allowance; a missing line becomes
                ' "---", 0, vol% and 0.
                gasItems = Split(sLine, vbTab)
                If sLine = "" Then
                    ReDim gasItems(3)
                    gasItems(0) = "---"
                    gasItems(1) = 0
                    gasItems(2) = "vol%"
                    gasItems(3) = 0
                End If
                With m_CommonCylinderGas(c, n)
                    .GasName = IIf(gasItems(0) = "---", "", gasItems(0))
                    ' CSngComma parses the concentration text into a Single.
                    .concentration = CSngComma(gasItems(1))
                    .unit = gasItems(2)
                    ' Allowance is parsed as a Single and then rounded by CInt, which rounds
                    ' halves to even: "2.5" gives 2 and "3.5" gives 4.
                    .allowance = CInt(CSngComma(gasItems(3)))
                End With
            Next
        Next

        ' Inlet values default to 0 when their keys are absent.
        m_CommonInlet(0) = ini.ReadValueFromIniFile("Inlet", "GAS1", "0", fpath)
        m_CommonInlet(1) = ini.ReadValueFromIniFile("Inlet", "GAS2", "0", fpath)
        m_CommonInlet(2) = ini.ReadValueFromIniFile("Inlet", "GAS3", "0", fpath)
        m_CommonInlet(3) = ini.ReadValueFromIniFile("Inlet", "base", "0", fpath)
    End Sub

    ''' <summary>
    ''' Writes the common cylinder data in the layout that CommonCylinderRead parses. Blank names
    ''' become "---" so the first field is never empty and the reader maps it back to an empty name.
    ''' </summary>
    Public Sub CommonCylinderWrite()
        Dim ini As DockingE2.General.IniFile = New DockingE2.General.IniFile
        Dim fpath As String = Mid(m_IniFileName, 1, InStrRev(m_IniFileName, "\")) & COMMON_CYLINDER_FILENAME
        Dim strTmp As String
        Dim i As Integer
        Dim c As Integer
        Dim n As Integer

        For i = 0 To 11
            With m_CommonCylinder(i)
                strTmp = IIf(Trim(.CylinderName) = "", "---", .CylinderName) & vbTab
                strTmp = strTmp & .PNo & vbTab
                strTmp = strTmp & .SNo & vbTab
                strTmp = strTmp & .YYYMMDD & vbTab
                strTmp = strTmp & .valid & vbTab
                strTmp = strTmp & .RealGas & vbTab
                strTmp = strTmp & .AirFlush & vbTab
                strTmp = strTmp & .AirPurge & vbTab
                strTmp = strTmp & .BumpGasSuction & vbTab
                strTmp = strTmp & .CalGasSuction & vbTab
                strTmp = strTmp & .GasRetentionSuction & vbTab
                strTmp = strTmp & .GasResidenceTime & vbTab
                strTmp = strTmp & .SH & vbTab
                strTmp = strTmp & .SHupperlimit & vbTab
                strTmp = strTmp & .SHunderlimit
            End With
            ini.WriteValueToIniFile("Cylinder", i + 1, strTmp, fpath)
        Next

        ' Gas lines go to CylinderGas1..CylinderGas12 with keys 1..6, matching the read loop.
        For c = 0 To 11
            For n = 0 To 5
                With m_CommonCylinderGas(c, n)
                    strTmp = IIf(Trim(.GasName) = "", "---", .GasName) & vbTab
                    strTmp = strTmp & .concentration & vbTab
                    strTmp = strTmp & .unit & vbTab
                    strTmp = strTmp & .allowance
                End With
                ini.WriteValueToIniFile("CylinderGas" & c + 1, n + 1, strTmp, fpath)
            Next
        Next

        ' Inlet values are written under the same four keys that the reader uses.
        ini.WriteValueToIniFile("Inlet", "GAS1", m_CommonInlet(0), fpath)
        ini.WriteValueToIniFile("Inlet", "GAS2", m_CommonInlet(1), fpath)
        ini.WriteValueToIniFile("Inlet", "GAS3", m_CommonInlet(2), fpath)
        ini.WriteValueToIniFile("Inlet", "base", m_CommonInlet(3), fpath)
    End Sub

    ''' <summary>
    ''' Copies the embedded resource named here to CommonCylinder.ini beside the main INI file
    ''' through g_ClsOther.Resorce2File.
    ''' </summary>
    Private Sub MakeCommonCylinderFile()
        Dim fpath As String = Mid(m_IniFileName, 1, InStrRev(m_IniFileName, "\")) & COMMON_CYLINDER_FILENAME
        g_ClsOther.Resorce2File("DockingE2.SDM-PC3CommonCylinder.ini", fpath)
    End Sub
#End Region

#End Region

End Class
