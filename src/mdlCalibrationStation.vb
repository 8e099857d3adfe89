Option Explicit On

Imports System.Globalization
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Threading

Namespace General

    ''' <summary>
    ''' The program's globals: the objects created at start-up, the constants and enums shared by the
    ''' station, detector and window classes, and small locale helpers. Sub Main is the entry point.
    ''' </summary>
    Public Module mdlCalibrationStation

    #Region "Globals"

        Public g_Setting As Setting
        Public g_AppLog As General.AppLog
        Public g_MainForm As frmMain
        Public g_Cradles As Cradles
        Public g_ClsAppMessage As General.AppMessage
        Public g_ClsOther As ClsOther
        Public g_ClsStringHandler As ClsStringHandler

        ''' <summary>The system database (M_RIGHTUSE, M_CRADLE).</summary>
        Public g_SysDataLocation As String
        ''' <summary>The log database used when the INI names none.</summary>
        Public g_DefLogDataLocation As String

        ''' <summary>The folder of the exe; log\ and bmp\ sit below it.</summary>
        Public StartupDirectory As String
        ''' <summary>The culture name the program runs in ("ja-JP" changes title and layouts).</summary>
        Public curCul As String

        ''' <summary>The format of the #...# date literals spliced into SQL.</summary>
        Public LocaleDateFormat As String = "yyyy\/MM\/dd HH\:mm\:ss"

        ''' <summary>The next free IDS.ID, set by frmMain_Load.</summary>
        Public g_deviceID As Integer
        ''' <summary>Seconds between repeated manual tests; negative means no repetition.</summary>
        Public g_LoadTestInterval As Integer = -1
        Public g_LoadTestAlternately As Boolean = False
        ''' <summary>Dry-gas zero/span step of the running manual test; -1 means none.</summary>
        Public g_SHisDryGasZero As Integer = -1
        Public g_SHisDryGasSpan As Integer = -1
        Public g_InAutoProcess As Boolean = False
        Public g_AutoProcessType As Integer = 0
        Public g_DevEnv As Boolean = False
        ''' <summary>When set, every log-list line is also written to each port's command log.</summary>
        Public g_check As Boolean = False

        ''' <summary>Solenoid number, cylinder gas and timings of the running test, one row a cylinder.</summary>
        Public dtbSolenoidAndGas As New DataTable

        Public g_EOT As String = ChrW(4)
        Public g_ACK As String = ChrW(6)

        ' Database passwords; the values stay the placeholders found in the sources.
        Public PASSWD_DB As String = "<db-password>"
        Public g_DBPassWord As String = "<db-password>"
        Public g_pwd As String = "<db-password>"
        Public PASSWORD As String = "<db-password>"
        Public EncStr As String = "<db-password>"
        Public ConThreadTime As Integer = 1000
        Public ConRetryCount As Integer = 10

        ''' <summary>Whether a leading space is accepted in device text fields.</summary>
        Public Space1stOK As Boolean = False

    #End Region

    #Region "Constants"

        Public Const g_ERR_SUCCESS As Integer = 0
        Public Const RTN_OK As Integer = 0
        Public Const RET_NORMAL As Integer = 0
        Public Const NO_ERR As Integer = 0
        Public Const APPLOG_STATUS As Short = 1
        Public Const MAX_SENSOR_CNT As Integer = 6
        Public Const MAX_SENSOR_NUMBER As Integer = 2
        Public Const MESSAGE_CONTROL_CX_EACH_COMMAND As String = "MESSAGE_CONTROL_CX_EACH_COMMAND"

    #End Region

    #Region "Enums and structures"

        ''' <summary>
        ''' LOG_HEAD header types. The values are the TYPES numbers stored in LOG_HEAD (1 interval,
        ''' 9 interval with sampling, 2 alarm trend, 3 calibration history, 5 alarm events,
        ''' 6 trouble, 7 power, 10 bump test, 11 snapshot, 13 leak snapshot, 14 setting change,
        ''' 15 alarm check); the models' own names for a header are aliases of its number: a name
        ''' takes the number of the record its model's CheckDuplicate looks for under it, and one that
        ''' looks for none takes a number no record is written with.
        ''' </summary>
        Public Enum HeaderTypeEnums
            enumHeadBasic = 0
            enumHeadInstrument = 0
            enumHeadCalibration = 0
            enumHeadInterval = 1
            enumHeadAlarmTrend = 1
            enumHeadAlarm = 2
            enumHeadAlarmEvntCt = 2
            enumHeadEvent = 2
            enumHeadSettings = 2
            enumHeadSampling = 2
            enumHeadFn = 2
            enumHeadHistory = 3
            enumHeadExchg = 3
            enumHeadSettingsV3 = 3
            enumHeadGos = 3
            enumHeadCalibrationTrend = 3
            enumHeadAlarmEvent = 5
            enumHeadEolPoint = 5
            enumHeadCalibrate = 5
            enumHeadHI = 5
            enumHeadPumpStd = 5
            enumHeadTrouble = 6
            enumHeadEolFail = 6
            enumHeadStel = 6
            enumSiteCalibration = 6
            enumHeadSTELTrend = 6
            enumHeadPower = 7
            enumHeadVpv_failed = 7
            enumHeadMmp = 7
            enumHeadTwa = 7
            enumHeadTWATrend = 7
            enumHeadIntFast = 9
            enumHeadAlarmEventTrend = 9
            enumHeadBumpTest = 10
            enumHeadVpv_pass = 10
            enumHeadSettingsV5 = 10
            enumHeadFTP = 10
            enumHeadUserEvent = 10
            enumHeadAlarmMinuteTrend = 10
            enumHeadSnapShot = 11
            enumHeadBumpSuccess = 11
            enumHeadAdjust = 11
            enumHeadBump = 11
            enumHeadSiteFn = 11
            enumHeadPumpControl = 11
            enumHeadLeakSnapShot = 13
            UAR_TypeAlarmBufEp = 13
            enumHeadPeak = 13
            enumHeadCal = 13
            enumHeadSiteZero = 13
            enumHeadCalFail = 14
            enumHeadEventV5 = 14
            enumHeadPeel = 14
            enumHeadMaintenance = 14
            enumHeadSTELTWA = 14
            enumHeadAlarmCheck = 15
            enumHeadInfo = 16
            enumHeadShutDown = 17
            enumHeadLOW = 18
            enumHeadMan = 19
            enumHeadZeroCalibrate = 20
        End Enum

        ''' <summary>Indices of the device list images, in the order frmMain_Load adds them.</summary>
        Public Enum _enumListViewImage
            DISCONNECT_GXFORCE = 0
            FAILURE_GXFORCE = 1
            PP_CONNCET_GXFORCE = 2
            PP_DISCONNECT_GXFORCE = 3
            PP_FAILURE_GXFORCE = 4
            PP_GXFORCE = 5
            DISCONNECT_GW3 = 6
            FAILURE_GW3 = 7
            PP_CONNCET_GW3 = 8
            PP_DISCONNECT_GW3 = 9
            PP_FAILURE_GW3 = 10
            PP_GW3 = 11
            DISCONNECT_IS04 = 12
            FAILURE_IS04 = 13
            PP_CONNCET_IS04 = 14
            PP_DISCONNECT_IS04 = 15
            PP_FAILURE_IS04 = 16
            PP_IS04 = 17
            DISCONNECT_EAGLE3 = 18
            FAILURE_EAGLE3 = 19
        End Enum

        ''' <summary>Log-list line modes of frmMain.WriteLogList.</summary>
        Public Enum ENUM_LOG_LIST_MODE
            NORMAL = 1
            DEBUG = 2
        End Enum

        Public Enum EnumSuccessOrFail
            FAIL = 0
            SUCCESS = 1
        End Enum

        Public Enum FormResultStatus
            STATUS_GOOD = 0
            STATUS_BAD = 1
            STATUS_ALARM = 2
        End Enum

        Public Enum EnumCalibrationResult
            Wait = 0
            OK = 1
            FAIL = 2
        End Enum

        Public Enum EnumOX
            O = 0
            X = 1
        End Enum

        ''' <summary>Sensor type codes the detectors report; 1 is the oxygen sensor (margin from 20.9 %).</summary>
        Public Enum SensorType
            ToxicGas_Short = 1
        End Enum

        ''' <summary>The SENSOR_TYPE of a device window's sensor row (row 0 IR, row 1 the oxygen/MBF slot, others EC).</summary>
        Public Enum SensorTypeEnum
            enumSensorIR = 0
            enumSensorOXY = 1
            enumSensorMBF = 1
            enumSensorEC = 6
        End Enum

        ''' <summary>The judgement of a calibration or bump row: 0 to 2 by gas, else the PROCESS_ERR code (dev.err).</summary>
        Public Enum ResultStatus
            Fail = 0
            Pass = 1
            PassFail = 2
            InsufficientFlow = -4
            CommError = -5
            ZeroCalibrationFail = -6
            N2CalibrationFail = -7
            SystemError = -9
        End Enum

        ''' <summary>The log browser's icons of station results (SDMRESULT rows, the SM images).</summary>
        Public Enum EnumHistoryCalibrationIcon
            ID_TREE_ANALYSIS = 24
            ID_TREE_CHECK = 27
            ID_TREE_BUMP = 30
        End Enum

        Public Enum CheckMaxMinBill
            eAlarm = 0
            eAlarm2 = 1
            StelLow = 2
            STEL = 3
            TWA = 4
            eCalib = 5
        End Enum

        Public Enum PasswordTypeEnum
            enumUser = 2
            enumMaintenance = 3
            enumAdjust = 4
            enumFactory = 5
        End Enum

        ''' <summary>What a password dialog is opened for.</summary>
        Public Enum enumPasswordTypes
            enumSDM = 0
            enumGX3R = 1
            enumGasSelect = 4
        End Enum

        ''' <summary>A failed settings write of a detector window: -1 the detector did not answer, -2 another detector is docked, -3 a parameter.</summary>
        Public Enum ENM_WRITE
            WRITE_DEVICE_SERIALNO_ERROR = -1
            WRITE_DEVICE_MODEL_ERROR = -2
            WRITE_DEVICE_PARAM_ERROR = -3
        End Enum

        Public Enum LogMode
            Command = 0
            Failure = 1
        End Enum

        Public Enum AppCode
            DockingE2 = 0
        End Enum

        Public Enum g_Rs232
            RC_SUCCESS = 0
        End Enum

        ''' <summary>One gas of the station's correction-factor table.</summary>
        Public Structure CorrectType
            Public GasName As String
            Public GasUnit As String
            Public Boundary As String
            Public LowFc As String
            Public HighFc As String
            Public SDMflag As Object
        End Structure

    #End Region

    #Region "Start"

        ''' <summary>
        ''' Creates the globals in the order frmMain needs them and runs the main window.
        ''' </summary>
        Public Sub Main(ByVal args() As String)
            Application.EnableVisualStyles()
            Application.SetCompatibleTextRenderingDefault(False)

            curCul = Thread.CurrentThread.CurrentCulture.Name
            Thread.CurrentThread.CurrentUICulture = New CultureInfo(curCul)
            StartupDirectory = Application.StartupPath

            g_AppLog = New General.AppLog
            g_ClsAppMessage = New General.AppMessage
            g_ClsStringHandler = New ClsStringHandler
            g_ClsOther = New ClsOther

            g_SysDataLocation = StartupDirectory & "\SysData.mdb"
            g_DefLogDataLocation = StartupDirectory & "\LogData.mdb"
            General.OleDbCon.CreateIfMissing(g_SysDataLocation, Path.Combine(Application.StartupPath, "schema", "SystemDB.sql"))
            General.OleDbCon.CreateIfMissing(g_DefLogDataLocation, Path.Combine(Application.StartupPath, "schema", "LogDB.sql"))

            g_Setting = New Setting(StartupDirectory & "\SDM-PC3.ini")
            g_Setting.ReadSetting()
            g_Setting.CommonCylinderRead()

            g_Cradles = New Cradles
            ReadLoadTestOptions(args)
            g_MainForm = New frmMain
            Application.Run(g_MainForm)
        End Sub

        ''' <summary>
        ''' The load-test options of the command line: /LoadTest n repeats each manual bump test or calibration
        ''' n seconds after the last one ended, until Cancel; with /Alternately bump test and calibration take turns.
        ''' </summary>
        Public Sub ReadLoadTestOptions(ByVal args() As String)
            Dim i As Integer = Array.IndexOf(args, "/LoadTest")
            If i >= 0 Then g_LoadTestInterval = CInt(args(i + 1))
            g_LoadTestAlternately = Array.IndexOf(args, "/Alternately") >= 0
        End Sub

    #End Region

    #Region "Models"

        ''' <summary>True for the 04 family (CO-04, CX-04, HS-04, OX-04, SC-04 ...), which Welretro drives.</summary>
        Public Function is04(ByVal model As String) As Boolean
            If model Is Nothing Then Return False
            Return model.Contains("-04")
        End Function

        ''' <summary>True for the GW-3 family and CMS-4, which GW3 drives.</summary>
        Public Function isGW3(ByVal model As String) As Boolean
            If model Is Nothing Then Return False
            Return model.StartsWith("GW-3") OrElse model = "CMS-4"
        End Function

        ''' <summary>The number of sensor channels of a model; 0 for an unknown model.</summary>
        Public Function SensorCount(ByVal model As String) As Integer
            If is04(model) OrElse isGW3(model) Then Return 2
            Select Case model
                Case "GX-Force" : Return 4
                Case "GX-6100", "9000Series", "EAGLE3" : Return 6
            End Select
            Return 0
        End Function

    #End Region

    #Region "Locale"

        ''' <summary>The decimal separator of the current culture.</summary>
        Public Function getDecimalPoint() As String
            Return CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        End Function

        ''' <summary>True when the current culture writes a decimal comma.</summary>
        Public Function DecimalComma() As Boolean
            Return getDecimalPoint() = ","
        End Function

        ''' <summary>The field separator for CSV files: the culture's list separator.</summary>
        Public Function separator() As String
            Return CultureInfo.CurrentCulture.TextInfo.ListSeparator
        End Function

        ' A number's text with either "." or "," as its decimal mark, in the current culture's form.
        Private Function ToCultureNumber(ByVal value As Object) As String
            Dim s As String = Trim(CStr(value))
            Return s.Replace(",", getDecimalPoint()).Replace(".", getDecimalPoint())
        End Function

        ''' <summary>CSng that accepts a decimal point or a decimal comma whatever the culture.</summary>
        Public Function CSngComma(ByVal value As Object) As Single
            If TypeOf value Is String Then
                Return CSng(ToCultureNumber(value))
            End If
            Return CSng(value)
        End Function

        ''' <summary>IsNumeric that accepts a decimal point or a decimal comma whatever the culture.</summary>
        Public Function IsNumericComma(ByVal value As Object) As Boolean
            If TypeOf value Is String Then
                Return IsNumeric(ToCultureNumber(value))
            End If
            Return IsNumeric(value)
        End Function

        ' Date text as shown in the current culture, also in the Finnish form whose time uses dots
        ' (d.M.yyyy H.mm.ss), which CDate alone does not read.
        Private Function ParseDateFinland(ByVal value As Object, ByRef result As Date) As Boolean
            If value Is Nothing OrElse value Is DBNull.Value Then Return False
            If TypeOf value Is Date Then
                result = CDate(value)
                Return True
            End If
            Dim s As String = Trim(CStr(value))
            If s = "" Then Return False
            If Date.TryParse(s, CultureInfo.CurrentCulture, DateTimeStyles.None, result) Then Return True
            If Date.TryParse(s, CultureInfo.InvariantCulture, DateTimeStyles.None, result) Then Return True
            Dim parts() As String = s.Split(" "c)
            If parts.Length = 2 Then
                Dim t As String = parts(0) & " " & parts(1).Replace(".", ":")
                If Date.TryParse(t, CultureInfo.CurrentCulture, DateTimeStyles.None, result) Then Return True
            End If
            Return Date.TryParseExact(s, New String() {"d.M.yyyy H.mm.ss", "d.M.yyyy H.mm", "d.M.yyyy"}, _
                                      CultureInfo.InvariantCulture, DateTimeStyles.None, result)
        End Function

        ''' <summary>
        ''' Converts a date shown in the current culture (Finnish included) to a Date. With withTime
        ''' False only the day is kept.
        ''' </summary>
        Public Function CDateFinland(ByVal value As Object, ByVal withTime As Boolean) As Date
            Dim result As Date
            If Not ParseDateFinland(value, result) Then
                result = CDate(value)
            End If
            If withTime Then
                Return result
            End If
            Return result.Date
        End Function

        ''' <summary>True when CDateFinland can read the value.</summary>
        Public Function isDateFinland(ByVal value As Object) As Boolean
            Dim result As Date
            Return ParseDateFinland(value, result)
        End Function

    #End Region

    #Region "Encryption"

        Private Function CreateCipher(ByVal key As String) As TripleDESCryptoServiceProvider
            Dim des As New TripleDESCryptoServiceProvider
            Using md5 As New MD5CryptoServiceProvider
                des.Key = md5.ComputeHash(Encoding.UTF8.GetBytes(key))
            End Using
            des.Mode = CipherMode.ECB
            des.Padding = PaddingMode.PKCS7
            Return des
        End Function

        ''' <summary>Encrypts text with a key into Base64 (the station password kept in .sdm files).</summary>
        Public Function EncryptString(ByVal plain As String, ByVal key As String) As String
            Dim data() As Byte = Encoding.UTF8.GetBytes(If(plain, ""))
            Using des As TripleDESCryptoServiceProvider = CreateCipher(key)
                Dim enc() As Byte = des.CreateEncryptor().TransformFinalBlock(data, 0, data.Length)
                Return Convert.ToBase64String(enc)
            End Using
        End Function

        ''' <summary>Decrypts what EncryptString made with the same key; "" when it cannot.</summary>
        Public Function DecryptString(ByVal cipher As String, ByVal key As String) As String
            Try
                Dim data() As Byte = Convert.FromBase64String(cipher)
                Using des As TripleDESCryptoServiceProvider = CreateCipher(key)
                    Dim dec() As Byte = des.CreateDecryptor().TransformFinalBlock(data, 0, data.Length)
                    Return Encoding.UTF8.GetString(dec)
                End Using
            Catch ex As Exception
                Return ""
            End Try
        End Function

    #End Region

    #Region "Log browser helpers"

        ''' <summary>The header SEQNO (RELNO) that a detail row of the table points to, as text.</summary>
        Public Function getRelNo(ByVal table As String, ByVal seqNo As Object) As String
            Dim con As General.OleDbCon = Nothing
            Try
                con = New General.OleDbCon(g_Setting.DataLocation, "<db-password>", 1000, 10)
                Dim ret As Object = con.SelectSqlScalar("SELECT RELNO FROM " & table & " WHERE SEQNO = ?", CStr(seqNo))
                If ret Is Nothing OrElse ret Is DBNull.Value Then Return ""
                Return CStr(ret)
            Finally
                If con IsNot Nothing Then con.Disconnect()
            End Try
        End Function

        ''' <summary>
        ''' The power-on period of a detector around a time: ponDate is its last power-on at or
        ''' before atDate and poffDate its first power-off at or after it, from the POWER_EVENT rows
        ''' (POWER_TYPE 0 off, other values on) under the detector's LOG_HEAD rows. A missing end is
        ''' atDate itself.
        ''' </summary>
        Public Sub PonPoff(ByVal model As Object, ByVal serialNo As Object, ByVal atDate As Object, ByRef ponDate As Object, ByRef poffDate As Object)
            Dim con As General.OleDbCon = Nothing
            Try
                con = New General.OleDbCon(g_Setting.DataLocation, "<db-password>", 1000, 10)
                Dim sFrom As String = " FROM POWER_EVENT PE, LOG_HEAD LH WHERE PE.RELNO = LH.SEQNO AND LH.SERIALNO = ?"
                Dim pon As Object = con.SelectSqlScalar("SELECT MAX(PE.DATES)" & sFrom & " AND PE.POWER_TYPE <> 0 AND PE.DATES <= ?", CStr(serialNo), CDate(atDate))
                Dim poff As Object = con.SelectSqlScalar("SELECT MIN(PE.DATES)" & sFrom & " AND PE.POWER_TYPE = 0 AND PE.DATES >= ?", CStr(serialNo), CDate(atDate))
                ponDate = If(pon Is Nothing OrElse pon Is DBNull.Value, CDate(atDate), CDate(pon))
                poffDate = If(poff Is Nothing OrElse poff Is DBNull.Value, CDate(atDate), CDate(poff))
            Finally
                If con IsNot Nothing Then con.Disconnect()
            End Try
        End Sub

        ''' <summary>
        ''' Fills the log browser's test print list (lvwPrintTest) with the bump tests of the selected
        ''' tree node, as prtCalLog fills lvwPrint with the calibrations: per test a row with the
        ''' header fields, the judgement and the gas names, then a row of the readings before and a
        ''' row of the readings after. dateGroup ("yyyy/MM") limits the tests to one month.
        ''' </summary>
        Public Sub prtTestLog(ByVal dateGroup As String)
            Dim frm As frmLog = Nothing
            For Each f As Form In Application.OpenForms
                If TypeOf f Is frmLog Then frm = CType(f, frmLog)
            Next
            If frm Is Nothing Then Return

            Dim con As General.OleDbCon = Nothing
            Try
                con = New General.OleDbCon(g_Setting.DataLocation, "<db-password>", 1000, 10)

                ' The selected node's path gives serial, station and user, one level per checked box.
                Dim fieldSearch As String = ""
                Dim values As New List(Of Object)
                Dim path As String = If(frm.tvwHistory.SelectedNode Is Nothing, "", frm.tvwHistory.SelectedNode.FullPath)
                Dim levels() As String = Split(path, "\")
                Dim lv As Integer = 0
                Dim columns() As String = {"BP.SERIALNO", "BP.STATIONID", "BP.USERID"}
                Dim boxes() As CheckBox = {frm.chkSerialNo, frm.chkStationID, frm.chkUserID}
                For k As Integer = 0 To 2
                    If boxes(k).Checked Then
                        Dim v As String = If(lv < levels.Length, levels(lv), "")
                        fieldSearch &= " AND " & columns(k) & " = ?"
                        values.Add(v)
                        lv += 1
                    End If
                Next

                Dim sql As String = "SELECT BP.SERIALNO, BP.STATIONID, BP.USERID, LH.MODEL, BP.DATES"
                For g As Integer = 1 To MAX_SENSOR_CNT
                    sql &= ", BP.GAS" & g & "NAME, BP.GAS" & g & "FULL, BP.GAS" & g & "POINT, BP.GAS" & g & "UNIT, BP.GAS" & g & "ENABLE, BP.GAS" & g & "BEFORE, BP.GAS" & g & "AFTER, BP.GAS" & g & "JUDGE"
                Next
                sql &= " FROM BUMP AS BP, LOG_HEAD AS LH WHERE BP.RELNO = LH.SEQNO AND BP.PROCESS_ERR = 0"
                If dateGroup <> "" Then
                    Dim first As New DateTime(CInt(dateGroup.Substring(0, 4)), CInt(dateGroup.Substring(5, 2)), 1)
                    sql &= " AND BP.DATES >= ? AND BP.DATES < ?"
                    values.InsertRange(0, New Object() {first, first.AddMonths(1)})
                End If
                sql &= fieldSearch & " ORDER BY BP.SERIALNO, BP.DATES"

                Dim dr As System.Data.OleDb.OleDbDataReader = con.SelectSql(sql, values.ToArray())
                With frm.lvwPrintTest
                    .BeginUpdate()
                    .Items.Clear()
                    Do While dr.Read()
                        Dim li As ListViewItem = .Items.Add(CStr(dr.GetValue(0)))
                        li.SubItems.Add(g_ClsStringHandler.DBNull2NullStr(dr.GetValue(1)))
                        li.SubItems.Add(g_ClsStringHandler.DBNull2NullStr(dr.GetValue(2)))
                        li.SubItems.Add(g_ClsStringHandler.DBNull2NullStr(dr.GetValue(3)))
                        li.SubItems.Add(Format(dr.GetValue(4), "G"))
                        Dim liBefore As ListViewItem = .Items.Add("")
                        Dim liAfter As ListViewItem = .Items.Add("")
                        For k As Integer = 1 To 5
                            liBefore.SubItems.Add("")
                            liAfter.SubItems.Add("")
                        Next
                        Dim pass As Boolean = True
                        Dim names As New List(Of String)
                        For g As Integer = 0 To 5
                            Dim c As Integer = 5 + g * 8
                            Dim used As Boolean = dr.GetValue(c) IsNot DBNull.Value AndAlso Not (dr.GetValue(c + 4) Is DBNull.Value OrElse CBool(dr.GetValue(c + 4)) = False)
                            If used Then
                                Dim fmt As String = g_ClsOther.GasValueFormat(CInt(dr.GetValue(c + 2)))
                                Dim unit As String = g_ClsStringHandler.DBNull2NullStr(dr.GetValue(c + 3))
                                names.Add(CStr(dr.GetValue(c)) & "(" & Format(CSng(dr.GetValue(c + 1)), fmt) & unit & ")")
                                liBefore.SubItems.Add(g_ClsOther.GasValueAtFormat(CSng(g_ClsStringHandler.DBNull2Zero(dr.GetValue(c + 5))), CInt(dr.GetValue(c + 2))) & unit)
                                liAfter.SubItems.Add(g_ClsOther.GasValueAtFormat(CSng(g_ClsStringHandler.DBNull2Zero(dr.GetValue(c + 6))), CInt(dr.GetValue(c + 2))) & unit)
                                If CInt(g_ClsStringHandler.DBNull2Zero(dr.GetValue(c + 7))) = 1 Then pass = False
                            Else
                                names.Add("")
                                liBefore.SubItems.Add("")
                                liAfter.SubItems.Add("")
                            End If
                        Next
                        li.SubItems.Add(If(pass, "PASS", "FAIL"))
                        li.SubItems.Add(g_ClsAppMessage.GetMessage("String091"))
                        For Each n As String In names
                            li.SubItems.Add(n)
                        Next
                        liBefore.SubItems.Insert(6, New ListViewItem.ListViewSubItem(liBefore, g_ClsAppMessage.GetMessage("String092")))
                        liAfter.SubItems.Insert(6, New ListViewItem.ListViewSubItem(liAfter, g_ClsAppMessage.GetMessage("String093")))
                    Loop
                    .EndUpdate()
                End With
                dr.Close()
            Finally
                If con IsNot Nothing Then con.Disconnect()
            End Try
        End Sub

        ''' <summary>
        ''' Tells what the main window's device list selection holds: sn nothing selected, sm a
        ''' detector row, sc a station row (model SDM-...). A selection of both kinds is one that
        ''' the command buttons cannot act on.
        ''' </summary>
        Public Sub ElemNumbers(ByRef sn As Object, ByRef sm As Object, ByRef sc As Object)
            Dim lvw As ListView = g_MainForm.lvwDevice
            Dim modelCol As Integer = lvw.Columns.IndexOf(g_MainForm.chdModel)
            sn = lvw.SelectedItems.Count = 0
            sm = False
            sc = False
            For Each item As ListViewItem In lvw.SelectedItems
                Dim model As String = ""
                If modelCol >= 0 AndAlso modelCol < item.SubItems.Count Then model = item.SubItems(modelCol).Text
                If model.StartsWith("SDM-") Then
                    sc = True
                Else
                    sm = True
                End If
            Next
        End Sub

    #End Region

    End Module

End Namespace
