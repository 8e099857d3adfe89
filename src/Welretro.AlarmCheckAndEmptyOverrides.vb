' Records a Welretro device's settings and alarm-check results in an OLE DB log database, and
' looks up rows in the sensor table LIData. Many base-device read/write overrides here have empty
' bodies and return 0. Insert_other writes one WELRETRO row under an ID the caller supplies,
' packing multi-part settings into tab-separated text. InsertAlarmCheck first finds or creates a
' Log_Head header row. It then adds at most one Alarm_Check row per header and check date, linked
' to the header through RelNo. The lookup members scan the second dimension of LIData and return
' the first matching index, or a fixed default when nothing matches.
Partial Public Class Welretro
    Inherits BaseDevice

    ''' <summary>
    ''' Inserts new record on other database table
    ''' </summary>
    Private Sub Insert_other(ByVal newID As Long, ByVal logOleDB As General.OleDbCon)
        ' The 55 column names and the 55 values below pair up by position, so adding a setting
        ' means adding a name and a value at the same place in both lists.
        Dim sSql As String = "INSERT INTO WELRETRO ("
        sSql &= "ID ,"  '0
        sSql &= "LP ,"  '1
        sSql &= "US ,"  '2
        sSql &= "UZ ,"  '3
        sSql &= "W9 ,"
        sSql &= "HN ,"
        sSql &= "WG ,"
        sSql &= "BS ,"
        sSql &= "UJ ,"
        sSql &= "U2 ,"
        sSql &= "XT ,"
        sSql &= "GT ,"
        sSql &= "GY ,"
        sSql &= "LJ ,"
        sSql &= "LK ,"
        sSql &= "PN ,"
        sSql &= "GU ,"
        sSql &= "S7 ,"
        sSql &= "AP ,"
        sSql &= "AM ,"
        sSql &= "AF ,"
        sSql &= "B0 ,"
        sSql &= "AB ,"
        sSql &= "XB ,"
        sSql &= "SC ,"
        sSql &= "SD ,"
        sSql &= "SM ,"
        sSql &= "BK ,"
        sSql &= "BJ ,"
        sSql &= "BL ,"
        sSql &= "MR ,"
        sSql &= "BU ,"
        sSql &= "U0 ,"
        sSql &= "U7 ,"
        sSql &= "O7 ,"
        sSql &= "O4 ,"
        sSql &= "OP ,"
        sSql &= "XI ,"
        sSql &= "XL ,"
        sSql &= "JZ ,"
        sSql &= "U8 ,"
        sSql &= "SJ ,"
        sSql &= "SG ,"
        sSql &= "OI ,"
        sSql &= "JW ,"
        sSql &= "LW ,"
        sSql &= "MO ,"
        sSql &= "MP ,"
        sSql &= "PG ,"
        sSql &= "XW ,"
        sSql &= "IV ,"
        sSql &= "FQ ,"
        sSql &= "EN ,"
        sSql &= "JH ,"
        sSql &= "SE  "
        sSql &= ") VALUES ("

        ' newID is appended as a bare number rather than through Val2SqlStr, so it goes into the
        ' statement unquoted.
        sSql &= newID & ","
        sSql &= logOleDB.Val2SqlStr(HcTableNo) & ","

        ' Both zero-related values are read at index SensorCmdCount of their collections.
        sSql &= logOleDB.Val2SqlStr(Me.ZeroSuppress.Data(SensorCmdCount)) & ","
        sSql &= logOleDB.Val2SqlStr(Me.ZeroFollower.Read.Sensor(SensorCmdCount)) & ","

        sSql &= logOleDB.Val2SqlStr(Me.PartsDate(2)) & ","
        sSql &= logOleDB.Val2SqlStr(Me.ManufactureNumber.Read) & ","
        sSql &= logOleDB.Val2SqlStr(Me.IRMno) & ","

        sSql &= logOleDB.Val2SqlStr(Me.SPENo.Read) & ","
        sSql &= logOleDB.Val2SqlStr(Me.Destination.Read) & ","
        sSql &= logOleDB.Val2SqlStr(Me.Type) & ","

        sSql &= logOleDB.Val2SqlStr(Me.LCDBacklightTime.Read) & ","
        sSql &= logOleDB.Val2SqlStr(Me.HCLongLife.Read) & ","
        sSql &= logOleDB.Val2SqlStr(Me.HCLongLifeDisp.Read) & ","
        sSql &= logOleDB.Val2SqlStr(Me.LELType.Read) & ","
        sSql &= logOleDB.Val2SqlStr(Me.HCmode.Read) & ","

        sSql &= logOleDB.Val2SqlStr(Me.SpanDisp.Read) & ","

        sSql &= logOleDB.Val2SqlStr(Me.IRUnit.Read) & ","
        sSql &= logOleDB.Val2SqlStr(Me.IRAir) & ","
        sSql &= logOleDB.Val2SqlStr(Me.AlarmPattern.Read) & ","
        sSql &= logOleDB.Val2SqlStr(Me.TWA_A1H.Read) & ","
        sSql &= logOleDB.Val2SqlStr(Me.AlarmFunction.Read) & ","

        ' The two Stealth entries share one column, joined by a tab character, and keep their
        ' index order.
        Dim strNVLStealth As String = Me.Stealth(0) & vbTab & Me.Stealth(1)
        sSql &= logOleDB.Val2SqlStr(strNVLStealth) & ","

        sSql &= logOleDB.Val2SqlStr(Me.Buzzer) & ","

        ' The two confirmation-beep entries are stored the same way: element 0, a tab, then
        ' element 1.
        Dim strNVLSetConfirmationBeep As String = Me.SetConfirmationBeep(0) & vbTab & Me.SetConfirmationBeep(1)
        sSql &= logOleDB.Val2SqlStr(strNVLSetConfirmationBeep) & ","
        sSql &= logOleDB.Val2SqlStr(Me.CalibrationInterval.Read) & ","
        sSql &= logOleDB.Val2SqlStr(Me.CalibrationReminder.Read) & ","
        sSql &= logOleDB.Val2SqlStr(Me.CalibrationPeriodCheckMethod.Read) & ","
        sSql &= logOleDB.Val2SqlStr(Me.BumpInterval.Read) & ","
        sSql &= logOleDB.Val2SqlStr(Me.BumpReminder.Read) & ","
        sSql &= logOleDB.Val2SqlStr(Me.BumpPeriodCheckMethod.Read) & ","

        ' Three Notice entries are packed into one tab-separated field, in index order 0, 1, 2.
        Dim strNVLNotice As String = Me.Notice(0) & vbTab & Me.Notice(1) & vbTab & Me.Notice(2)
        sSql &= logOleDB.Val2SqlStr(strNVLNotice) & ","

        ' Four BumpCond fields go into a single column in a fixed order, so any reader must split
        ' on tabs and take the parts in that same order.
        Dim strNVLBumpCond As String = Me.BumpCond.BumpTime _
                                        & vbTab & Me.BumpCond.threshold _
                                        & vbTab & Me.BumpCond.BumpFailCalTime _
                                        & vbTab & Me.BumpCond.BumpFailCal
        sSql &= logOleDB.Val2SqlStr(strNVLBumpCond) & ","

        sSql &= logOleDB.Val2SqlStr(Me.BLE) & ","
        sSql &= logOleDB.Val2SqlStr(Me.AnyTimeIrDA) & ","
        sSql &= logOleDB.Val2SqlStr(Me.BLEadvertise) & ","
        sSql &= logOleDB.Val2SqlStr(Me.BLEsuspendON) & ","

        ' The priority value and its data share one column, separated by a tab.
        Dim strNVLDevicePriority As String = Me.DevicePriority & vbTab & Me.DevicePriorityData
        sSql &= logOleDB.Val2SqlStr(strNVLDevicePriority) & ","

        sSql &= logOleDB.Val2SqlStr(Me.IDVisibleOnOff.Read) & ","
        sSql &= logOleDB.Val2SqlStr(Me.LaunchBreakOnOff.Read) & ","
        sSql &= logOleDB.Val2SqlStr(Me.KeySound.Read) & ","
        sSql &= logOleDB.Val2SqlStr(Me.DispSetting.Read) & ","
        sSql &= logOleDB.Val2SqlStr(Me.AutoZero.Read) & ","
        sSql &= logOleDB.Val2SqlStr(Me.DemandZero) & ","
        Dim strNVLInitialGo As String = Me.InitialGo(0) & vbTab & Me.InitialGo(1)
        sSql &= logOleDB.Val2SqlStr(strNVLInitialGo) & ","
        sSql &= logOleDB.Val2SqlStr(Me.AutoWakeupOnOff) & ","
        sSql &= logOleDB.Val2SqlStr(Me.CalGroupOnOff) & ","
        ' The on/off flag and the stored password go into one field, flag first. The maintenance
        ' password below follows the same layout.
        Dim strNVLUserPassword As String = Me.UserPasswordOnOff.Read & vbTab & Me.UserPassword.Read
        sSql &= logOleDB.Val2SqlStr(strNVLUserPassword) & ","

        Dim strNVLMaintePassword As String = Me.MaintePasswordOnOff.Read & vbTab & Me.MaintePassword.Read
        sSql &= logOleDB.Val2SqlStr(strNVLMaintePassword) & ","

        sSql &= logOleDB.Val2SqlStr(Me.PasswordProtectOnOff.Read) & ","
        sSql &= logOleDB.Val2SqlStr(Me.DataLogOverwriteOnOff.Read) & ","
        sSql &= logOleDB.Val2SqlStr(Me.IRRomNumber.Read) & ","
        sSql &= logOleDB.Val2SqlStr(Me.IRSUMValue.Read) & ","
        sSql &= logOleDB.Val2SqlStr(Me.EN.Read) & ","
        sSql &= logOleDB.Val2SqlStr(Me.WakeUpDate) & ","
        ' The last value has no trailing comma because the closing parenthesis comes next.
        sSql &= logOleDB.Val2SqlStr(Me.Onetouch)
        sSql &= ")"

        ' The statement runs once, and nothing here checks its result.
        logOleDB.ExecuteSql(sSql)

    End Sub

    ''' <summary>
    ''' Returns ch when it is below m_SensorCmdCount and that channel's name is not "---", and
    ''' returns -1 otherwise. For example, with m_SensorCmdCount 4, ch 4 gives -1, and ch 2 named
    ''' "CO" gives 2.
    ''' </summary>
    Private Function ch2port(ByVal ch As Short) As Short
        Dim port As Short = -1
        ' Only the upper bound is checked. The last valid channel is m_SensorCmdCount - 1.
        If ch > m_SensorCmdCount - 1 Then Return port
        If m_name.Read.Data(ch) <> "---" Then
            port = ch
        End If
        ch2port = port
    End Function

#Region "COMMON"

    Friend Overrides Sub InsertAlarmCheck(ByVal logOleDB As General.OleDbCon, ByVal cradle As String, ByVal calDatePc As Date, ByVal LEDResult As Integer, ByVal BuzzerResult As Integer, ByVal VibratorResult As Integer)

        Dim sSql As String
        Dim obj As Object
        Dim RefNo As Long
        Dim SeqNo As Long

        ' A non-negative result is reused as the number of an existing header, and no new Log_Head
        ' row is made. A negative result leads to creating one.
        RefNo = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadAlarmCheck)

        If RefNo < 0 Then

            'create Log_head
            sSql = "SELECT MAX(SEQNO)+1"
            sSql &= " FROM Log_Head"
            ' MAX over an empty table yields NULL, which comes back as DBNull. Otherwise the next
            ' number is one past the highest, so a highest SEQNO of 41 gives 42.
            obj = logOleDB.SelectSqlScalar(sSql)
            If obj Is DBNull.Value Then
                RefNo = 1
            Else
                RefNo = CLng(obj)
            End If

            ' The column list names exactly two gases. The loop below produces matching values
            ' only when SensorCount is 2.
            sSql = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H,"
            sSql &= "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            sSql &= "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,"
            sSql &= "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            sSql &= "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            sSql &= "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,"
            sSql &= "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit "
            sSql &= ") Values ("
            sSql &= RefNo & ","
            sSql &= "'" & "Alarm Check" & "',"
            ' Dates are written as #-delimited literals in LocaleDateFormat, the same format used
            ' later when Alarm_Check is queried by date.
            sSql &= "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
            sSql &= "#" & Format(GasBase.Last, LocaleDateFormat) & "#,"
            sSql &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            sSql &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            sSql &= "'" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
            sSql &= 15 & ","
            ' Single quotes are doubled so that a model or ROM string containing an apostrophe
            ' stays inside its string literal.
            sSql &= "'" & Replace(Me.Model, "'", "''") & "',"
            sSql &= "'" & Replace(Me.RomNumber.Read, "'", "''") & "',"
            sSql &= GasBase.Interval & ","
            sSql &= GasBase.Sampling & ","
            ' FolderID is stored as a fixed placeholder string for these header rows.
            sSql &= "'" & "-----" & "',"
            sSql &= GasBase.Dcount & ","
            sSql &= GasBase.LunchBreak & ","
            sSql &= GasBase.LEL_lo & ","
            sSql &= GasBase.LEL_hi & ","
            sSql &= GasBase.ppm_lo & ","
            sSql &= GasBase.ppm_hi & ","
            sSql &= GasBase.vol_lo & ","
            sSql &= GasBase.vol_hi & ","
            sSql &= GasBase.A1H & ","

            'GAS_1,GAS_2
            For i As Integer = 0 To SensorCount - 1
                ' An empty gas name is stored as a single space rather than an empty string. The
                ' unit field two lines down is handled the same way.
                sSql &= "'" & IIf(Len(GasLists(i).Names) > 0, Replace(GasLists(i).Names, "'", "''"), " ") & "','"
                sSql &= GasLists(i).FullScale & "','"
                sSql &= GasLists(i).Digit & "',"
                ' Enabled is written as the literal True or False, not as a quoted string.
                sSql &= IIf(GasLists(i).Enabled = True, "True", "False") & ","
                sSql &= GasLists(i).Points & ",'"
                sSql &= IIf(Len(GasLists(i).Units) > 0, Replace(GasLists(i).Units, "'", "''"), " ") & "','"
                sSql &= GasLists(i).Max & "','"
                sSql &= GasLists(i).Avr & "','"
                sSql &= GasLists(i).Min & "',"
                sSql &= "#" & Format(GasLists(i).MaxDate, LocaleDateFormat) & "#,"
                sSql &= "#" & Format(GasLists(i).MinDate, LocaleDateFormat) & "#,'"
                sSql &= GasLists(i).Warning & "','"
                sSql &= GasLists(i).Alarm & "','"
                sSql &= GasLists(i).Stel & "','"
                sSql &= GasLists(i).Twa & "',"
                sSql &= GasLists(i).Ratio & ","
                sSql &= GasLists(i).IR_Hi_FullScale & ","
                sSql &= GasLists(i).IR_Hi_Chg & ","
                sSql &= GasLists(i).IR_Hi_Point & ",'"
                sSql &= Replace(GasLists(i).IR_Hi_Unit, "'", "''") & "'"
                ' Each sensor's block ends with a comma, except the last, which closes the VALUES
                ' list. With SensorCount 2, i = 0 ends with "," and i = 1 ends with ");".
                sSql &= IIf(i = SensorCount - 1, ");", ",")
            Next

            logOleDB.ExecuteSql(sSql)

        End If

        ' Counting rows with this RelNo and date makes the method safe to repeat: a second call
        ' for the same header and calDatePc inserts nothing.
        sSql = "SELECT count(*)"
        sSql &= " FROM Alarm_Check"
        sSql &= " Where RelNo=" & RefNo
        sSql &= " And Dates=" & "#" & Format(calDatePc, LocaleDateFormat) & "#"
        obj = logOleDB.SelectSqlScalar(sSql)

        ' SelectSqlScalar returns the count as an object, and only a count of zero leads to an
        ' insert.
        If obj = 0 Then
            ' Alarm_Check numbers follow the same scheme as Log_Head: highest SEQNO plus one, or 1
            ' when the table is empty.
            sSql = "SELECT MAX(SEQNO)+1"
            sSql &= " FROM Alarm_Check"
            obj = logOleDB.SelectSqlScalar(sSql)
            If obj Is DBNull.Value Then
                SeqNo = 1
            Else
                SeqNo = CLng(obj)
            End If

            sSql = "Insert Into Alarm_Check (SeqNo,RelNo,UserID,StationID,"
            sSql &= " SerialNo,"
            sSql &= " WriteDates, Dates, CRADLE, Date_Pc,"
            sSql &= " VIBRATION, LIGHT, BUZZER"
            sSql &= ") Values ("
            sSql &= SeqNo & ","
            sSql &= RefNo & ","
            sSql &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            sSql &= "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            sSql &= "'" & g_ClsOther.ChkNulls(GasBase.SerialNo, 20) & "',"
            ' WriteDates records the current time. Dates and Date_Pc both take calDatePc, and that
            ' is why the count query above matches this row on a later call.
            sSql &= "#" & Format(Now, LocaleDateFormat) & "#,"
            sSql &= "#" & Format(calDatePc, LocaleDateFormat) & "#,'"
            sSql &= Replace(cradle, "'", "''") & "',#"
            sSql &= Format(calDatePc, LocaleDateFormat) & "#,"
            ' Results go into VIBRATION, LIGHT and BUZZER in that order. LEDResult fills LIGHT,
            ' and this order differs from the parameter order.
            sSql &= VibratorResult & ","
            sSql &= LEDResult & ","
            sSql &= BuzzerResult & ")"
            logOleDB.ExecuteSql(sSql)

        End If

    End Sub

    ''' <summary>
    ''' Picks row 3 of LIData when GasPare is 2 and row 2 otherwise. It returns the first column
    ''' whose name contains "CO-H2", or 1 if none does. A match in column 0 returns 0.
    ''' </summary>
    Public Function GetTablePareNo(ByVal GasPare As Integer) As Integer
        Dim Sense As Integer
        Dim i As Integer

        GetTablePareNo = 1

        If GasPare = 2 Then
            Sense = 3
        Else
            Sense = 2
        End If

        For i = 0 To UBound(LIData, 2)
            ' InStr returns the 1-based position of the text, or 0 when it is absent. Visual Basic
            ' treats any nonzero position as True.
            If InStr(LIData(Sense, i).Name, "CO-H2") Then
                GetTablePareNo = i
                Exit For
            End If
        Next


    End Function

    ''' <summary>
    ''' The name comes from the argument, but full scale and unit come from AllGasData at the same
    ''' GasIndex. All three must equal the LIData entry's values. Without a match the result stays
    ''' 1.
    ''' </summary>
    Public Function GetTableNByName(ByVal GasIndex As Integer, ByVal GasName As String) As Integer
        Dim i As Integer

        GetTableNByName = 1
        For i = 0 To UBound(LIData, 2)
            If GasName = LIData(GasIndex, i).Name AndAlso
                    AllGasData.Read.FullScale(GasIndex) = LIData(GasIndex, i).FullScale AndAlso
                    AllGasData.Read.Unit(GasIndex) = LIData(GasIndex, i).Unit Then
                GetTableNByName = i
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Same three-way match as GetTableNByName, but the name also comes from AllGasData. The
    ''' default when nothing matches is 0, not 1, so callers cannot tell "no match" from a match in
    ''' column 0.
    ''' </summary>
    Public Overloads ReadOnly Property GetTableNo(ByVal GasIndex As Integer) As Integer
        Get
            Dim bExit As Boolean = False
            GetTableNo = 0
            For i As Integer = 0 To UBound(LIData, 2)
                If AllGasData.Read.GasName(GasIndex) = LIData(GasIndex, i).Name AndAlso
                 AllGasData.Read.FullScale(GasIndex) = LIData(GasIndex, i).FullScale AndAlso
                 AllGasData.Read.Unit(GasIndex) = LIData(GasIndex, i).Unit Then
                    GetTableNo = i
                    bExit = True
                    Exit For
                End If
            Next
        End Get
    End Property


    '------------------------------------------------------------------------------------------------------------

    Public Overrides Function LCDContrastRead() As Integer

    End Function

    ''' <summary>
    ''' Like the other overrides in this region with empty bodies, this returns 0, the default
    ''' Integer value, because nothing assigns the function's result.
    ''' </summary>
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

    ''' <summary>
    ''' Here the 0 result is returned explicitly rather than left as the default.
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

    ''' <summary>
    ''' The three arguments are ignored, and the result is 0.
    ''' </summary>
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

    Public Overrides Function BatteryWrite(ByVal dat As Integer) As Integer

    End Function

    Public Overrides Function CATAlarmRead() As Integer

    End Function

    ''' <summary>
    ''' The sensor values are ignored, and the result is 0. The other array-taking write overrides
    ''' below behave the same way.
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

    ''' <summary>
    ''' The password string is ignored. Nothing is stored on the device here, and 0 is returned.
    ''' </summary>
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

    ''' <summary>
    ''' Name, short name and factor are all ignored, and the result is 0. PreDefConvWrite further
    ''' down is handled the same way.
    ''' </summary>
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
    ''' No save is performed. The method returns 0, like FactoryRestoreWrite that follows.
    ''' </summary>
    Public Overrides Function FactorySaveSetWrite() As Integer

    End Function

    Public Overrides Function FactoryRestoreWrite() As Integer

    End Function

    Public Overrides Function PIDLowRead(ByVal No As Integer) As Integer

    End Function

    ''' <summary>
    ''' All eleven parameters are ignored, and the result is 0. PIDHighWrite, with the same
    ''' signature, behaves the same way.
    ''' </summary>
    Public Overrides Function PIDLowWrite(ByVal No As Integer,
                                          ByVal Digit As Single,
                                          ByVal Point As Integer,
                                          ByVal Unit As Integer,
                                          ByVal FullScale As Single,
                                          ByVal Warn As Single,
                                          ByVal Alarm As Single,
                                          ByVal Stel As Single,
                                          ByVal Twa As Single,
                                          ByVal AutoCal As Single,
                                          ByVal Factor As Single) As Integer

    End Function

    Public Overrides Function PIDHighRead(ByVal No As Integer) As Integer

    End Function

    Public Overrides Function PIDHighWrite(ByVal No As Integer,
                    ByVal Digit As Single,
                    ByVal Point As Integer,
                    ByVal Unit As Integer,
                    ByVal FullScale As Single,
                    ByVal Warn As Single,
                    ByVal Alarm As Single,
                    ByVal Stel As Single,
                    ByVal Twa As Single,
                    ByVal AutoCal As Single,
                    ByVal Factor As Single) As Integer

    End Function

    ''' <summary>
    ''' The last read override in the region, likewise returning 0.
    ''' </summary>
    Public Overrides Function MEDispAliveDispRead() As Integer

    End Function

#End Region

End Class
