' Records a gas detector's current settings and alarm-check results into database tables, and maps
' its sensor channels to entries in a lookup table, while the protocol overrides here do no device
' work. Insert_other builds one INSERT from the device's current property values and runs it
' through the connection's ExecuteSql. InsertAlarmCheck first reuses or creates a Log_Head row,
' then adds an Alarm_Check row linked to it through RelNo. The table lookups scan the second
' dimension of LIData and compare it against AllGasData, so both must be loaded before they are
' called. Every protocol override returns 0.
Imports DockingE2.General

Partial Public Class GW3
    Inherits DockingE2.BaseDevice

#Region "共通変数定義"
#End Region

#Region "LogHead"

    ''' <summary>雛形ヘッダテーブル登録</summary>
    ''' <param name="newID">ID</param>
    ''' <param name="logOleDB">コネクション</param>
    ''' <remarks>基本情報</remarks>
    Private Sub Insert_other(ByVal newID As Long, ByVal logOleDB As OleDbCon)
        'レコード初期化
        Dim strSql As String = "INSERT INTO GW3 ("
        'ID
        strSql = strSql & "ID ,"
        'Zero&Span Status
        strSql = strSql & "US ,"
        'Zero Value Decision
        strSql = strSql & "UZ ,"
        'Next Parts Change Date
        strSql = strSql & "W9 ,"
        'Serial No
        strSql = strSql & "HN ,"
        'Destinationa
        strSql = strSql & "BS ,"
        'Type
        strSql = strSql & "UJ ,"
        'LCDBacklightTime
        strSql = strSql & "U2 ,"
        'Span Disp
        strSql = strSql & "XT ,"
        'Alarm Ptn
        strSql = strSql & "PN ,"
        'TWA A1H
        strSql = strSql & "AP ,"
        'Alarm Type
        strSql = strSql & "AM ,"
        'Alarm function
        strSql = strSql & "AF ,"
        'Stealth
        strSql = strSql & "B0 ,"
        'Buzzer
        strSql = strSql & "AB ,"
        'Setup Confirmation Beep
        strSql = strSql & "XB ,"
        '--------------Calibration------------------
        'Calibration Interval Day
        strSql = strSql & "SC ,"
        'Calibration Reminder
        strSql = strSql & "SD ,"
        'Calibration Period Check Method
        strSql = strSql & "SM ,"
        'Bump Test Interval Day
        strSql = strSql & "BK ,"
        'Bump Test Reminder
        strSql = strSql & "BJ ,"
        'Bump Test Period Check Method
        strSql = strSql & "BL ,"
        'Notice
        strSql = strSql & "MR ,"
        'Bump Test Cond
        strSql = strSql & "BU ,"

        '------------------------------
        'Anytime Infrared Communication
        strSql = strSql & "U7 ,"
        'Visibly ID
        strSql = strSql & "XI ,"
        'LaunchBreak
        strSql = strSql & "XL ,"
        'Key Sound
        strSql = strSql & "JZ ,"
        'OperationAtStartup
        strSql = strSql & "U8 ,"
        'Initial_Zero
        strSql = strSql & "SJ ,"
        'Auto Zero
        strSql = strSql & "SG ,"
        'Initial Go
        strSql = strSql & "OI ,"
        'Auto Wakeup On/Off
        strSql = strSql & "JW ,"
        'Cal Group on off
        strSql = strSql & "LW ,"
        'User Password
        strSql = strSql & "MO ,"
        'User Mainte Password
        strSql = strSql & "MP ,"
        'Password Protect
        strSql = strSql & "PG ,"
        'Datalog Overwrite On Off
        strSql = strSql & "XW ,"
        'Wakeup Data and time
        strSql = strSql & "JH ,"
        'Onetouch
        strSql = strSql & "SE  "
        ' The column list ends here and the value list begins. Each value below is turned into SQL
        ' text by Val2SqlStr and followed by a comma, except the last. A value's position in this
        ' list decides which column above receives it, so adding or moving a setting means editing
        ' both lists together.
        strSql = strSql & ") VALUES ("
        'ID
        strSql = strSql & newID & ","
        'Zero&Span Status
        strSql = strSql & logOleDB.Val2SqlStr(ZeroSuppress.Data(SensorCmdCount)) & ","
        'Zero Value Decision
        strSql = strSql & logOleDB.Val2SqlStr(ZeroFollower.Read.Sensor(SensorCmdCount)) & ","
        'Next Parts Change Date
        strSql = strSql & logOleDB.Val2SqlStr(PartsDate(2)) & ","
        'Serial No
        strSql = strSql & logOleDB.Val2SqlStr(ManufactureNumber.Read) & ","
        'SPENo
        strSql = strSql & logOleDB.Val2SqlStr(SPENo.Read) & ","
        'Destinationa
        strSql = strSql & logOleDB.Val2SqlStr(Destination.Read) & ","
        'Type
        strSql = strSql & logOleDB.Val2SqlStr(Type) & ","
        'LCDBacklightTime
        strSql = strSql & logOleDB.Val2SqlStr(LCDBacklightTime.Read) & ","
        'Span Disp
        strSql = strSql & logOleDB.Val2SqlStr(SpanDisp.Read) & ","
        'Alarm Ptn
        strSql = strSql & logOleDB.Val2SqlStr(AlarmPattern.Read) & ","
        'TWA A1H
        strSql = strSql & logOleDB.Val2SqlStr(TWA_A1H.Read) & ","
        'Alarm Type
        strSql = strSql & logOleDB.Val2SqlStr(AlarmFunction.Read) & ","
        'Stealth
        Dim tmp As String = Stealth(0) & vbTab & Stealth(1)
        ' Stealth's first two elements are stored together in one text field, joined by a tab. For
        ' example, 1 and 0 become "1<tab>0", so anything reading this column has to split it on
        ' the tab.
        strSql = strSql & logOleDB.Val2SqlStr(tmp) & ","
        'Buzzer
        strSql = strSql & logOleDB.Val2SqlStr(Buzzer) & ","
        'Setup Confirmation Beep
        tmp = SetConfirmationBeep(0) & vbTab & SetConfirmationBeep(1)
        ' The confirmation beep's two elements share one field in the same tab-joined form as
        ' Stealth.
        strSql = strSql & logOleDB.Val2SqlStr(tmp) & ","
        '************ Calibration ********************
        'Calibration Interval Day
        strSql = strSql & logOleDB.Val2SqlStr(CalibrationInterval.Read) & ","
        'Calibration Reminder
        strSql = strSql & logOleDB.Val2SqlStr(CalibrationReminder.Read) & ","
        'Calibration Period Check Method
        strSql = strSql & logOleDB.Val2SqlStr(CalibrationPeriodCheckMethod.Read) & ","
        'Bump Test Interval Day
        strSql = strSql & logOleDB.Val2SqlStr(BumpInterval.Read) & ","
        'Bump Test Reminder
        strSql = strSql & logOleDB.Val2SqlStr(BumpReminder.Read) & ","
        'Bump Test Period Check Method
        strSql = strSql & logOleDB.Val2SqlStr(BumpPeriodCheckMethod.Read) & ","
        'Notice
        tmp = Notice(0) & vbTab & Notice(1) & vbTab & Notice(2)
        ' The three Notice elements go into one field, in index order 0, 1, 2, separated by tabs.
        strSql = strSql & logOleDB.Val2SqlStr(tmp) & ","
        'Bump Test Cond
        tmp = BumpCond.BumpTime & vbTab & BumpCond.threshold & vbTab & BumpCond.BumpFailCalTime & vbTab & BumpCond.BumpFailCal
        ' Four bump-condition members are packed into one field in a fixed order: BumpTime,
        ' threshold, BumpFailCalTime, BumpFailCal. A reader has to unpack them in that same order.
        strSql = strSql & logOleDB.Val2SqlStr(tmp) & ","

        'Anytime Infrared Communication
        strSql = strSql & logOleDB.Val2SqlStr(AnyTimeIrDA) & ","
        'Vibsibly ID
        strSql = strSql & logOleDB.Val2SqlStr(IDVisibleOnOff.Read) & ","
        'LaunchBreak
        strSql = strSql & logOleDB.Val2SqlStr(LaunchBreakOnOff.Read) & ","
        'Key Sound
        strSql = strSql & logOleDB.Val2SqlStr(KeySound.Read) & ","
        'OperationAtStartup '=DispSetting.Read
        strSql = strSql & logOleDB.Val2SqlStr(DispSetting.Read) & ","
        'Initial_Zero '=AutoZero.Read
        strSql = strSql & logOleDB.Val2SqlStr(AutoZero.Read) & ","
        'Auto Zero
        strSql = strSql & logOleDB.Val2SqlStr(DemandZero) & ","
        'Initial Go
        '	1	Off(0x00) / On(0x01)
        tmp = CInt(InitialGo(0)) & vbTab & CInt(InitialGo(1))
        ' CInt converts each of the two InitialGo elements to a whole number before they are
        ' joined. The field therefore holds integer text such as "0<tab>1" rather than each
        ' element's own string form.
        strSql = strSql & logOleDB.Val2SqlStr(tmp) & ","
        'Auto Wakeup On/Off
        strSql = strSql & logOleDB.Val2SqlStr(AutoWakeupOnOff) & ","
        'Cal Group
        strSql = strSql & logOleDB.Val2SqlStr(CalGroupOnOff) & ","
        'User Password
        tmp = UserPasswordOnOff.Read & vbTab & UserPassword.Read
        ' The user password's on/off flag comes first and the password text second, separated by a
        ' tab, all in one field.
        strSql = strSql & logOleDB.Val2SqlStr(tmp) & ","
        'Mainte Password
        tmp = MaintePasswordOnOff.Read & vbTab & MaintePassword.Read
        ' The maintenance password uses the same flag-then-password layout as the user password.
        strSql = strSql & logOleDB.Val2SqlStr(tmp) & ","
        'Password Protect
        strSql = strSql & logOleDB.Val2SqlStr(PasswordProtectOnOff.Read) & ","
        'Datalog Overwrite On Off
        strSql = strSql & logOleDB.Val2SqlStr(DataLogOverwriteOnOff.Read) & ","
        'Wakeup Data and time
        strSql = strSql & logOleDB.Val2SqlStr(WakeUpDate) & ","
        'Onetouch
        strSql = strSql & logOleDB.Val2SqlStr(Onetouch)
        ' After the last value, which has no trailing comma, only the closing parenthesis is
        ' needed to complete the statement.
        strSql = strSql & ")"
        ' The statement is sent as one piece. Nothing here checks the result, so any failure
        ' surfaces only through ExecuteSql's own behaviour.
        logOleDB.ExecuteSql(strSql)
    End Sub

    ''' <summary>Channel 2 Port</summary>
    ''' <param name="Ch">Channel No</param>
    ''' <returns>ポート番号</returns>
    ''' <remarks>Channel 2 Port</remarks>
    Private Function ch2port(ByVal Ch As Short) As Short
        ' -1 is the result for a channel that has no usable port.
        Dim PortNo As Short = -1
        ' Only channels below m_SensorCmdCount are considered. With a count of 3, channels 0 to 2
        ' pass and channel 3 returns -1.
        If Ch <= m_SensorCmdCount - 1 Then
            ' A channel whose name reads "---" is treated as empty. With names "CO", "---", Ch=0
            ' returns 0 and Ch=1 returns -1.
            If m_name.Read.Data(Ch) <> "---" Then PortNo = Ch
        End If
        ' When the channel is valid, the port number is simply the channel number itself.
        ch2port = PortNo
    End Function

    ''' <summary>
    ''' Stores one alarm-check result (LED, buzzer and vibrator) for the device. It first finds or
    ''' creates the Log_Head row that groups alarm checks, then adds an Alarm_Check row under it
    ''' unless one already exists for the same header and date.
    ''' </summary>
    Friend Overrides Sub InsertAlarmCheck(ByVal logOleDB As OleDbCon, ByVal cradle As String, ByVal calDatePc As Date, ByVal LEDResult As Integer, ByVal BuzzerResult As Integer, ByVal VibratorResult As Integer)
        Dim row As Integer

        ' CheckDuplicate supplies the existing Log_Head number for this device and the alarm-check
        ' header type. A negative result means there is none, so a new header row is created
        ' below.
        Dim relNo As Long = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadAlarmCheck)
        If relNo < 0 Then
            Dim strSql As String
            ' The new header number is the highest existing SEQNO plus one. On an empty table MAX
            ' returns NULL, which arrives as DBNull, so numbering starts at 1.
            strSql = "SELECT MAX(SEQNO)+1"
            strSql = strSql & " FROM Log_Head"
            Dim obj As Object = logOleDB.SelectSqlScalar(strSql)
            If obj Is DBNull.Value Then
                relNo = 1
            Else
                relNo = CLng(obj)
            End If
            ' The column list names the Gas1 and Gas2 columns explicitly. The loop below appends
            ' one group of sixteen values per sensor, in the same order as those columns.
            strSql = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            strSql = strSql & "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            strSql = strSql & "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,"
            strSql = strSql & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            strSql = strSql & "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            strSql = strSql & "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,"
            strSql = strSql & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit "
            strSql = strSql & ") Values ("
            strSql = strSql & relNo & ","
            ' The Names column always receives the fixed text 'Alarm Check' for headers made here.
            strSql = strSql & "'Alarm Check',"
            ' Dates are wrapped in # as OleDb/Access date literals, formatted with
            ' LocaleDateFormat so the database parses them consistently.
            strSql = strSql & "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
            strSql = strSql & "#" & Format(GasBase.Last, LocaleDateFormat) & "#,"
            strSql = strSql & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            strSql = strSql & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            strSql = strSql & "'" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
            ' The Types column receives the LOGA_POINTER_SIZE constant, not a value read from the
            ' device.
            strSql = strSql & LOGA_POINTER_SIZE & ","
            ' Doubling single quotes keeps the text inside its SQL literal. For example, a model
            ' text O'X becomes 'O''X'.
            strSql = strSql & "'" & Replace(Model, "'", "''") & "',"
            strSql = strSql & "'" & Replace(RomNumber.Read, "'", "''") & "',"
            strSql = strSql & GasBase.Interval & ","
            strSql = strSql & GasBase.Sampling & ","
            ' FolderID is filled with a fixed placeholder, '-----'.
            strSql = strSql & "'-----',"
            strSql = strSql & GasBase.Dcount & ","
            strSql = strSql & GasBase.LunchBreak & ","
            strSql = strSql & GasBase.LEL_lo & ","
            strSql = strSql & GasBase.LEL_hi & ","
            strSql = strSql & GasBase.ppm_lo & ","
            strSql = strSql & GasBase.ppm_hi & ","
            strSql = strSql & GasBase.vol_lo & ","
            strSql = strSql & GasBase.vol_hi & ","
            strSql = strSql & GasBase.A1H & ","
            ' One group of values is appended per sensor, from 0 to SensorCount - 1, in this
            ' order: name, full scale, digit, enabled, points, unit, max, average, min, max date,
            ' min date, warning, alarm, STEL, TWA, ratio, then the four IR-high fields.
            For row = 0 To SensorCount - 1
                ' IIf evaluates both branches, so Replace runs even on an empty name. An empty
                ' name or unit is stored as a single space. Enabled is written as an unquoted
                ' True/False literal.
                strSql = strSql & "'" & IIf(Len(GasLists(row).Names) > 0, Replace(GasLists(row).Names, "'", "''"), " ") & "','" & GasLists(row).FullScale & "','" & GasLists(row).Digit & "'," & IIf(GasLists(row).Enabled, "True", "False") & ","
                strSql = strSql & GasLists(row).Points & ",'" & IIf(Len(GasLists(row).Units) > 0, Replace(GasLists(row).Units, "'", "''"), " ") & "','"
                strSql = strSql & GasLists(row).Max & "','" & GasLists(row).Avr & "','" & GasLists(row).Min & "',"
                ' The max and min timestamps use the same # date-literal format as the header
                ' dates.
                strSql = strSql & "#" & Format(GasLists(row).MaxDate, LocaleDateFormat) & "#,#" & Format(GasLists(row).MinDate, LocaleDateFormat) & "#,'"
                strSql = strSql & GasLists(row).Warning & "','" & GasLists(row).Alarm & "','" & GasLists(row).Stel & "','" & GasLists(row).Twa & "'," & GasLists(row).Ratio & ","
                strSql = strSql & GasLists(row).IR_Hi_FullScale & "," & GasLists(row).IR_Hi_Chg & "," & GasLists(row).IR_Hi_Point & ",'" & Replace(GasLists(row).IR_Hi_Unit, "'", "''") & "'"
                ' The last sensor's group closes the statement with ");" and every earlier group
                ' ends with a comma. With SensorCount 2, the first group ends with "," and the
                ' second with ");".
                strSql = strSql & IIf(row = SensorCount - 1, ");", ",")
            Next
            logOleDB.ExecuteSql(strSql)
        End If

        ' This counts Alarm_Check rows that already exist under this header for the same
        ' calibration date, as a duplicate test.
        Dim strWhere As String = "SELECT count(*)"
        strWhere = strWhere & " FROM Alarm_Check"
        strWhere = strWhere & " Where RelNo=" & relNo
        strWhere = strWhere & " And Dates=#" & Format(calDatePc, LocaleDateFormat) & "#"
        Dim obj2 As Object = logOleDB.SelectSqlScalar(strWhere)

        ' A row is inserted only when the count is 0. Calling again with the same header and
        ' calDatePc therefore adds nothing.
        If obj2 = 0 Then
            ' Alarm_Check numbering follows the same MAX+1 pattern as the header, starting at 1 on
            ' an empty table.
            strWhere = "SELECT MAX(SEQNO)+1"
            strWhere = strWhere & " FROM Alarm_Check"
            Dim seqno As Long
            Dim obj As Object = logOleDB.SelectSqlScalar(strWhere)
            If obj Is DBNull.Value Then
                seqno = 1
            Else
                seqno = CLng(obj)
            End If
            Dim sql As String = "Insert Into Alarm_Check (SeqNo,RelNo,UserID,StationID, SerialNo,"
            sql = sql & " WriteDates, Dates, CRADLE, Date_Pc,"
            sql = sql & " VIBRATION, LIGHT, BUZZER"
            sql = sql & ") Values ("
            sql = sql & seqno & "," & relNo & ",'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "','" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "','" _
                & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
            ' WriteDates records the moment of saving (Now). Dates and Date_Pc both receive
            ' calDatePc, which is also the value the duplicate test above matches on. The cradle
            ' text has its quotes doubled.
            sql = sql & "#" & Format(Now, LocaleDateFormat) & "#,#" & Format(calDatePc, LocaleDateFormat) & "#,'" & Replace(cradle, "'", "''") & "',#" & Format(calDatePc, LocaleDateFormat) & "#,"
            ' The order here is vibrator, LED, buzzer, matching the VIBRATION, LIGHT, BUZZER
            ' columns. It is not the order of the method's parameters.
            sql = sql & VibratorResult & "," & LEDResult & "," & BuzzerResult & ")"
            logOleDB.ExecuteSql(sql)
        End If
    End Sub

#End Region

#Region "プロトコル"
    ''' <summary>ヘッダタイプに対応するポインター</summary>
    ''' <param name="GasPare">ヘッダタイプ</param>
    ''' <returns>ポインター</returns>
    ''' <remarks></remarks>
    Public Function GetTablePareNo(ByVal GasPare As Integer) As Integer
        ' Finds the LIData column whose name contains "CO-H2", searching a row chosen by the
        ' header type.
        Dim EndNum As Integer, i As Integer, TabNo As Integer
        Dim LogAType As Integer

        TabNo = 1
        ' Header type 2 searches row 3; any other value searches row 2.
        If GasPare = 2 Then
            LogAType = 3
        Else
            LogAType = 2
        End If
        ' EndNum is UBound - 1, so the highest column of LIData is never examined.
        EndNum = UBound(LIData, 2) - 1
        '    ローディング開始
        For i = 0 To EndNum
            ' InStr returns a position greater than 0 when the text appears anywhere in the name,
            ' so a name like "CO-H2 x" also matches.
            If InStr(LIData(LogAType, i).Name, "CO-H2") Then
                TabNo = i
                Exit For
            End If
        Next i
        '    ローディング終了
        GetTablePareNo = TabNo
    End Function

    ''' <summary>
    ''' Finds the LIData column in row GasIndex whose name equals GasName and whose full scale and
    ''' unit equal the device's values for that gas.
    ''' </summary>
    Public Function GetTableNByName(ByVal GasIndex As Integer, ByVal GasName As String) As Integer
        ' 1 is returned when no column satisfies all three tests.
        Dim RetValue As Integer = 1
        Dim TabNo As Integer
        Dim EndNum As Integer

        EndNum = UBound(LIData, 2) - 1

        '    ローディング開始
        For TabNo = 0 To EndNum
            ' All three of name, full scale and unit must agree; the first column that passes ends
            ' the loop.
            If GasName = LIData(GasIndex, TabNo).Name Then
                If AllGasData.Read.FullScale(GasIndex) = LIData(GasIndex, TabNo).FullScale Then
                    If AllGasData.Read.Unit(GasIndex) = LIData(GasIndex, TabNo).Unit Then
                        RetValue = TabNo
                        Exit For
                    End If
                End If
            End If
        Next TabNo
        '    ローディング終了
        GetTableNByName = RetValue
    End Function

    ''' <summary>
    ''' Works like GetTableNByName, but takes the gas name from AllGasData and falls back to 0
    ''' instead of 1 when nothing matches.
    ''' </summary>
    Public ReadOnly Property GetTableNo(ByVal GasIndex As Integer) As Integer
        Get
            Dim ExitFlg As Boolean = False
            Dim RetValue As Integer = 0

            Dim EndNum As Integer = UBound(LIData, 2) - 1
            Dim TabNo As Integer = 0
            '----------------- ローディング開始
            For TabNo = 0 To EndNum
                ' The name, full scale and unit all come from the device's current gas data for
                ' the same GasIndex row.
                If AllGasData.Read.GasName(GasIndex) = LIData(GasIndex, TabNo).Name Then
                    If AllGasData.Read.FullScale(GasIndex) = LIData(GasIndex, TabNo).FullScale Then
                        If AllGasData.Read.Unit(GasIndex) = LIData(GasIndex, TabNo).Unit Then
                            RetValue = TabNo
                            ExitFlg = True
                            Exit For
                        End If
                    End If
                End If
            Next TabNo
            '----------------- ローディング終了

            Return RetValue
        End Get
    End Property

#End Region

#Region "LogA Protocol"
    ''' <summary>
    ''' Each body left empty returns the Integer default, 0, because a VB Function that never
    ''' assigns its result yields that default. These calls therefore exchange nothing with the
    ''' device.
    ''' </summary>
    Public Overrides Function LCDContrastRead() As Integer
    End Function

    Public Overrides Function LCDContrastWrite(ByVal contrast As Integer) As Integer
    End Function

    Public Overrides Function AlarmPointDispRead() As Integer
    End Function

    Public Overrides Function AlarmPointDispWrite(ByVal dat As Integer) As Integer
    End Function

    Public Overrides Function FlammablePatternRead() As Integer
    End Function

    Public Overrides Function FlammablePatternWrite(ByVal data1 As Integer, ByVal data2 As Integer) As Integer
    End Function

    Friend Overrides Function RefreshDisplay(ByVal dat As String) As Integer
    End Function

    ''' <summary>
    ''' The explicit Return 0 gives callers the same value as the empty overrides.
    ''' </summary>
    Public Overrides Function GasCalibrationCheck2() As Integer
        Return 0
    End Function

    Public Overrides Function ConfirmationBeepRead() As Integer
    End Function

    Public Overrides Function ConfirmationBeepWrite(ByVal typ As Integer) As Integer
    End Function

    Public Overrides Function LBModeRead() As Integer
    End Function

    Public Overrides Function LBModeWrite(ByVal LBMenu As Integer, ByVal BarTime As Integer, ByVal LeakBuzzer As Integer) As Integer
    End Function

    Public Overrides Function AlarmSilenceOnOffRead() As Integer
    End Function

    Public Overrides Function AlarmSilenceOnOffWrite(ByVal isOn As Integer) As Integer
    End Function

    Public Overrides Function PIDNameRead(ByVal No As Integer) As Integer
    End Function

    Public Overrides Function PIDNameWrite(ByVal No As Integer, ByVal lname As String, ByVal sname As String) As Integer
    End Function

    Public Overrides Function AlrRangeOnOffRead() As Integer
    End Function

    Public Overrides Function AlrRangeOnOffWrite(ByVal Oxy As Integer, ByVal H2s As Integer, ByVal Co As Integer) As Integer
    End Function

    Public Overrides Function ppmRangeRead() As Integer
    End Function

    Public Overrides Function ppmRangeWrite(ByVal isppm As Integer) As Integer
    End Function

    Public Overrides Function DataLogClearRead() As Integer
    End Function

    Public Overrides Function DataLogClearWrite(ByVal isOn As Integer) As Integer
    End Function

    Public Overrides Function ShDryRead() As Integer
    End Function

    Public Overrides Function ShDryWrite(ByVal isDry As Integer) As Integer
    End Function

    ''' <summary>
    ''' BatteryWrite ignores dat and returns 0.
    ''' </summary>
    Public Overrides Function BatteryWrite(ByVal dat As Integer) As Integer
    End Function

    Public Overrides Function CATAlarmRead() As Integer
    End Function
    ''' <summary>
    ''' The sensor values passed in are not read.
    ''' </summary>
    Public Overrides Function CATAlarmWrite(ByVal sensorValue() As Single) As Integer
    End Function

    Public Overrides Function SubADValueRead() As Integer
    End Function

    Public Overrides Function Station_UserRead() As Integer
    End Function
    Public Overrides Function Station_UserWrite(ByVal Station As Integer, ByVal User As Integer) As Integer
    End Function
    Public Overrides Function GasCombinationRead() As Integer
    End Function
    Public Overrides Function GasCombinationWrite(ByVal lst() As Integer) As Integer
    End Function

    Public Overrides Function GasFullScaleRead() As Integer
    End Function

    Public Overrides Function GasFullScaleWrite(ByVal sensorValue() As Single) As Integer
    End Function

    Public Overrides Function GasDigitRead() As Integer
    End Function

    Public Overrides Function GasDigitWrite(ByVal sensorValue() As Single) As Integer
    End Function

    Public Overrides Function GasUnitRead() As Integer
    End Function

    Public Overrides Function GasUnitWrite(ByVal sensorValue() As Integer) As Integer
    End Function

    Public Overrides Function ConversionOnOffRead() As Integer
    End Function

    Public Overrides Function ConversionOnOffWrite(ByVal isOn As Integer) As Integer
    End Function

    Public Overrides Function PasswordOnOffRead() As Integer
    End Function

    Public Overrides Function PasswordOnOffWrite(ByVal isOn As Integer) As Integer
    End Function

    Public Overrides Function PasswordRead() As Integer
    End Function

    Public Overrides Function PasswordWrite(ByVal dat As String) As Integer
    End Function
    Public Overrides Function IRAutoRangeRead() As Integer
    End Function

    Public Overrides Function IRAutoRangeWrite(ByVal dat As Integer, ByVal Subdat() As Integer) As Integer
    End Function

    Public Overrides Function LongNameRead(ByVal typ As Integer) As Integer
    End Function

    Public Overrides Function LongNameWrite(ByVal typ As Integer, ByVal dat As String) As Integer
    End Function

    Public Overrides Function UserConvRead(ByVal No As Integer) As Integer
    End Function

    Public Overrides Function UserConvWrite(ByVal No As Integer, ByVal lname As String, ByVal sname As String, ByVal factor As Single) As Integer
    End Function
    Public Overrides Function GasRatioRead() As Integer
    End Function
    Public Overrides Function GasRatioWrite(ByVal sensorValue() As Integer) As Integer
    End Function

    Public Overrides Function ConvCntRead() As Integer
    End Function

    Public Overrides Function ConvCntWrite(ByVal cnt As Integer) As Integer
    End Function

    Public Overrides Function PreDefConvRead(ByVal No As Integer) As Integer
    End Function

    Public Overrides Function PreDefConvWrite(ByVal No As Integer, ByVal lname As String, ByVal sname As String, ByVal factor As Single) As Integer
    End Function

    Public Overrides Function GasNameRead() As Integer
    End Function

    Public Overrides Function GasNameWrite(ByVal sensorValue() As String) As Integer
    End Function

    Public Overrides Function GasSensorTypeRead() As Integer
    End Function

    Public Overrides Function GasSensorTypeWrite(ByVal sensorValue() As Integer) As Integer
    End Function

    Public Overrides Function GasPointRead() As Integer
    End Function

    Public Overrides Function GasPointWrite(ByVal sensorValue() As Integer) As Integer
    End Function
    Public Overrides Function CatMeEVRead() As Integer
    End Function
    Public Overrides Function CatMeEVWrite(ByVal CATData As Integer, ByVal MEData As Integer) As Integer
    End Function
    Public Overrides Function CatMeH2DARead() As Integer
    End Function
    Public Overrides Function CatMeH2DAWrite(ByVal CATData As Integer, ByVal MEData As Integer, ByVal H2Data As Integer) As Integer
    End Function
    Public Overrides Function CatMeZeroDARead() As Integer
    End Function
    Public Overrides Function MEZeroSpanRead() As Integer
    End Function
    ''' <summary>
    ''' Neither the factory save nor the factory restore does anything; both return 0.
    ''' </summary>
    Public Overrides Function FactorySaveSetWrite() As Integer
    End Function
    Public Overrides Function FactoryRestoreWrite() As Integer
    End Function

    Public Overrides Function PIDLowRead(ByVal No As Integer) As Integer
    End Function

    ''' <summary>
    ''' All eleven arguments are ignored and the result is 0.
    ''' </summary>
    Public Overrides Function PIDLowWrite(ByVal No As Integer, ByVal Digit As Single, ByVal Point As Integer, ByVal Unit As Integer, ByVal FullScale As Single, ByVal Warn As Single, ByVal Alarm As Single, ByVal Stel As Single, ByVal Twa As Single, ByVal AutoCal As Single, ByVal Factor As Single) As Integer
    End Function
    Public Overrides Function PIDHighRead(ByVal No As Integer) As Integer
    End Function

    Public Overrides Function PIDHighWrite(ByVal No As Integer, ByVal Digit As Single, ByVal Point As Integer, ByVal Unit As Integer, ByVal FullScale As Single, ByVal Warn As Single, ByVal Alarm As Single, ByVal Stel As Single, ByVal Twa As Single, ByVal AutoCal As Single, ByVal Factor As Single) As Integer
    End Function
    Public Overrides Function MEDispAliveDispRead() As Integer
    End Function
    Public Overrides Function MEDispAliveDispWrite(ByVal MEDisp As Integer, ByVal AliveDisp As Integer) As Integer
    End Function

    Public Overrides Function LogaRemainDispRead() As Integer
    End Function

    Public Overrides Function LogaRemainDispWrite(ByVal dat As Integer) As Integer
    End Function

    ''' <summary>
    ''' Returns 0 without reading any pointer.
    ''' </summary>
    Public Overrides Function LoggerPointerRead() As Integer
    End Function
    Public Overrides Function SubBoardWrite() As Integer
    End Function

    Public Overrides Function ConvInfoRead(ByVal No As Integer) As Integer
    End Function

    Public Overrides Function ConvInfoWrite(ByVal No As Integer, ByVal Warn As Single, ByVal Alarm As Single, ByVal Ratio As Single, ByVal type As Integer) As Integer
    End Function
    Public Overrides Function OtherEVRead() As Integer
    End Function

    Public Overrides Function OtherEVWrite(ByVal dat As Integer) As Integer
    End Function

    Public Overrides Function LogoDispRead() As Integer
    End Function

    Public Overrides Function LogoDispWrite(ByVal dat As Integer) As Integer
    End Function

    Public Overrides Function GasNameDispRead() As Integer
    End Function

    Public Overrides Function GasNameDispWrite(ByVal dat As Integer) As Integer
    End Function

    Public Overrides Function DateTimeDispRead() As Integer
    End Function

    Public Overrides Function DateTimeDispWrite(ByVal dat As Integer) As Integer
    End Function

    Public Overrides Function UserLogoRead() As Integer
    End Function

    Public Overrides Function UserLogoWrite(ByVal dat As String) As Integer
    End Function
    Public Overrides Function OxyAlarmTypeRead() As Integer
    End Function

    Public Overrides Function OxyAlarmTypeWrite(ByVal OxyAlarmType As Integer) As Integer
    End Function

    Public Overrides Function BumpFuncRead() As Integer
    End Function

    ''' <summary>
    ''' Unlike its Read counterpart, this is declared without Overrides, so only calls made through
    ''' a GW3-typed reference reach it. It returns 0.
    ''' </summary>
    Public Function BumpFuncWrite(ByVal dat As Integer) As Integer
    End Function

    Public Overrides Function catOnOffRead() As Integer
    End Function

    ''' <summary>
    ''' Like catOnOffRead, it has no body and returns 0.
    ''' </summary>
    Public Overrides Function catOnOffWrite(ByVal data1 As Integer) As Integer
    End Function

#End Region

End Class
