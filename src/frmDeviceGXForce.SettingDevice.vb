' Writes the settings entered on this form into a connected GXForce device, commits them on the
' device, and then replaces the device's database records with a new device log inside one
' transaction. The single method reads the form controls in a fixed order and makes one device
' write per setting. It stops at the first write that returns a nonzero status and jumps to
' CloseDB with -1. After the writes it stores to EEPROM, optionally saves defaults or alarm
' settings, reloads sensor data through the cradle, and pauses between these steps while keeping
' the UI pumping messages. The database phase runs under a SyncLock, advances the shared
' g_deviceID counter and reports failures as -9.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports DockingE2.General
Imports DockingE2.General.DataBaseUtils
Imports System.Threading
Imports DockingE2.General.RegistryUtils
Imports DockingE2.General.OleDbCon

Partial Public Class frmDeviceGXForce
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns 0 on success, -1 when a device read or write fails, -2 when the serial number stored
    ''' on dev does not match the one read back, and -9 when the database phase fails. Every device
    ''' call returns an Integer status, and any value other than 0 counts as failure.
    ''' </summary>
    Private Function SettingDeviceAndInsertDeviceLog(ByRef dev As GXForce) As Integer

        ' res_code starts at 0 because Integer locals default to zero; the outer Catch depends on
        ' this to tell a device-phase exception from a database-phase one.
        Dim res_code As Integer
        Dim buf As GXForce.ResponseA7
        Dim IsDiffSerial As Boolean
        Dim TypeTable As Integer
        Dim TWA As Integer
        Dim bufZeroSup() As Integer
        Dim cDB As OleDbCon = Nothing
        Dim dtStartTime As DateTime
        Dim intDevID As Integer
        Dim HCTableNo() As Integer
        Dim sensorHC() As Single
        Dim sensorIR() As Integer

        Dim aDateCom() As String
        Dim aSrcName() As String

        Dim HCTableNoList As String = ""

        ' The sensor arrays have SensorCmdCount elements, and aDateCom has one more, because a VB
        ' ReDim bound is the last index, not the length.
        ReDim sensorHC(dev.SensorCmdCount - 1)
        ReDim sensorIR(dev.SensorCmdCount - 1)
        ReDim aDateCom(dev.SensorCmdCount)
        ' HCTableNo holds four elements, indexes 0 to 3, and is reused as scratch for the
        ' calibration groups and later for the three notice values.
        ReDim HCTableNo(3)

        dtStartTime = Now
        ' intDevID holds the status code of each device call throughout the method, not an
        ' identifier; the serial number is read first so the comparison below sees the current
        ' device value.
        intDevID = dev.SerialNumberRead()
        If intDevID <> 0 Then
            res_code = -1

        ElseIf dev.SerialNo <> dev.SerialNumber.Read Then
            ' A device whose serial differs from the one cached on dev is rejected before anything
            ' is written.
            res_code = -2

        Else
            IsDiffSerial = False
            If txtSerialNo.Text <> dev.SerialNo Then
                IsDiffSerial = True
            End If
            Try
                g_MainForm.WriteLogList(2, "Write to " & Trim(txtSerialNo.Text) & " start")
                'set the selected gas table's type to 0 or over 28 will face some error when configure this atex 3 device
                TypeTable = GetTableNo(0)
                ' Sensor 0's table number is written as the main table only when it is between 1
                ' and 28 inclusive.
                If (TypeTable <> 0) AndAlso (TypeTable < 29) Then
                    intDevID = dev.WriteHcTableNo(TypeTable)
                    If intDevID <> 0 Then
                        res_code = -1
                        GoTo CloseDB
                    End If
                End If

                Dim ir As Integer
                Dim hc As Integer
                ir = dev.SensorCount

                ' Builds one two-digit hex entry per sensor, separated by commas. For example,
                ' tables 10 and 28 followed by an empty slot give "0A,1C,00".
                HCTableNoList = ""
                For hc = 0 To ir - 1
                    If hc <> 0 Then
                        HCTableNoList += ","
                    End If

                    ' A row showing "---(---)" is an unassigned sensor slot and is sent as table
                    ' "00".
                    If dgvSensor("SensorFullName", hc).Value <> "---(---)" Then
                        HCTableNoList += Hex(GetTableNo(hc)).PadLeft(2, "0"c)
                    Else
                        HCTableNoList += "00"
                    End If
                Next

                intDevID = dev.AllGasIndexWrite(HCTableNoList)
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                ' The alternate table chosen in cmbHcAlt is written after AllGasIndexWrite, under
                ' the same 1 to 28 condition, and is skipped when the combo shows "---(---)".
                If (TypeTable <> 0) AndAlso (TypeTable < 29) Then
                    If cmbHcAlt.SelectedItem <> "---(---)" Then
                        intDevID = dev.WriteHcTableNo(cmbHcAlt.SelectedIndex)
                        If intDevID <> 0 Then
                            res_code = -1
                            GoTo CloseDB
                        End If
                    End If
                End If

                ' Gas data is read back from the device after the table assignment and before the
                ' per-sensor alarm values are written.
                intDevID = dev.AllGasDataRead
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                ' buf is reused for every sensor, but all five alarm fields are overwritten on
                ' each pass, so no value carries over from the previous sensor. Any cell that is
                ' not numeric is sent as -121.
                For hc = 0 To ir - 1
                    If IsNumericComma(CStr(dgvSensor("Warning", hc).Value)) Then
                        buf.R.Warning = CSng(dgvSensor("Warning", hc).Value)
                    Else
                        buf.R.Warning = -121
                    End If

                    If IsNumericComma(CStr(dgvSensor("Alarm", hc).Value)) Then
                        buf.R.Alarm = CSng(dgvSensor("Alarm", hc).Value)
                    Else
                        buf.R.Alarm = -121
                    End If

                    If IsNumericComma(CStr(dgvSensor("AlarmH", hc).Value)) Then
                        buf.R.AlarmH = CSng(dgvSensor("AlarmH", hc).Value)
                    Else
                        buf.R.AlarmH = -121
                    End If

                    If IsNumericComma(CStr(dgvSensor("STEL", hc).Value)) Then
                        buf.R.Stel = CSng(dgvSensor("STEL", hc).Value)
                    Else
                        buf.R.Stel = -121
                    End If

                    If IsNumericComma(CStr(dgvSensor("TWA", hc).Value)) Then
                        buf.R.Twa = CSng(dgvSensor("TWA", hc).Value)
                    Else
                        buf.R.Twa = -121
                    End If

                    intDevID = dev.AlarmWrite(hc, buf)
                    If intDevID <> 0 Then
                        res_code = -1
                        GoTo CloseDB
                    End If
                Next hc

                ' The auto-calibration density is written per sensor, with the same -121
                ' substitute for non-numeric cells.
                Dim dblAutoCalDensity As Single
                For hc = 0 To ir - 1
                    If IsNumericComma(CStr(dgvSensor("AUTO_CAL", hc).Value)) Then
                        dblAutoCalDensity = CSng(dgvSensor("AUTO_CAL", hc).Value)
                    Else
                        dblAutoCalDensity = -121
                    End If

                    intDevID = dev.AutoCALDensityWrite(hc, dblAutoCalDensity)
                    If intDevID <> 0 Then
                        res_code = -1
                        GoTo CloseDB
                    End If
                Next hc

                For hc = 0 To ir - 1
                    ' The group letter becomes a zero-based index through its character code: "A"
                    ' (65) gives 0 and "C" (67) gives 2. Only the first character of the cell is
                    ' used.
                    HCTableNo(hc) = Asc(dgvSensor("CAL_GROUP", hc).Value) - 65
                Next hc

                intDevID = dev.CalGroupWrite(HCTableNo)
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                ' Slots 0 to 3 hold per-sensor On/Off flags as 1 or 0, and slot 4 holds the
                ' display checkbox. The same array is refilled below for the zero follower, and
                ' slots at or above ir stay 0 in both writes.
                ReDim bufZeroSup(4)
                For hc = 0 To ir - 1
                    bufZeroSup(hc) = IIf(dgvSensor("ZERO_SUPPRESS", hc).Value = "On", 1, 0)
                Next hc
                bufZeroSup(4) = IIf(chkDispSuppress.Checked, 1, 0)

                intDevID = dev.ZeroSuppressWrite(bufZeroSup)
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                For hc = 0 To ir - 1
                    bufZeroSup(hc) = IIf(dgvSensor("ZERO_FOLLOWER", hc).Value = "On", 1, 0)
                Next hc
                bufZeroSup(4) = IIf(chkDispFollower.Checked, 1, 0)

                intDevID = dev.ZeroFollowerWrite(bufZeroSup)
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                For hc = 0 To ir - 1
                    ' Maintenance dates are passed as the grid's strings, without conversion.
                    aDateCom(hc) = CStr(dgvSensor("MAINTE_DATE", hc).Value)
                Next hc

                intDevID = dev.MainteDateWrite(aDateCom)
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                ' ReDim without Preserve discards the maintenance dates. Indexes 4 and 5 receive
                ' the pump and battery dates, so SensorCmdCount must be at least 4 for these
                ' assignments to be in range.
                ReDim aDateCom(dev.SensorCmdCount + 1)
                For hc = 0 To ir - 1
                    aDateCom(hc) = CStr(dgvSensor("SENSOR_DATE", hc).Value)
                Next hc
                ' The pump and battery dates are sent as six characters: two-digit year, then
                ' month, then day.
                aDateCom(4) = Format(dtpPump.Value, "yyMMdd")
                aDateCom(5) = Format(dtpBattery.Value, "yyMMdd")

                intDevID = dev.PartsDateWrite(aDateCom)
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                intDevID = dev.UserIDWrite(txtUserID.Text)
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                intDevID = dev.StationIDWrite(txtStationID.Text)
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                intDevID = dev.SPENoWrite(txtSPENo.Text)
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                intDevID = dev.DestinationWrite(cmbDestination.SelectedIndex)
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                intDevID = dev.LCDBacklightTimeWrite(CInt(nudBacklight.Value))
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                ' Checkboxes are sent as 1 when checked and 0 otherwise; the writes that follow
                ' use the same IIf pattern.
                intDevID = dev.HCLongLifeWrite(IIf(chkLongEnagy.Checked, 1, 0))
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                'GXのみ対応
                'HC Long Life Display
                If dev.HCLongLifeDisp.Read <> -1 Then
                    ' The long-life display setting is written only when the device's
                    ' HCLongLifeDisp value is not -1.
                    intDevID = dev.HCLongLifeDispWrite(IIf(chkLongLifeDisp.Checked, 1, 0))
                    If intDevID <> 0 Then
                        res_code = -1
                        GoTo CloseDB
                    End If
                End If

                intDevID = dev.LELTypeWrite(cmbLEL.SelectedIndex)
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                intDevID = dev.SpanDispWrite(IIf(chkDispCalMax.Checked, 1, 0))
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                intDevID = dev.AlarmPatternWrite(IIf(chkAlarmLatching.Checked, 1, 0))
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                If rdoA1H.Checked Then
                    intDevID = dev.TWA_A1HWrite(1)
                Else
                    intDevID = dev.TWA_A1HWrite(0)
                End If
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                'GX2009用項目
                intDevID = dev.AlarmFunctionWrite(IIf(chkAlarmFunction.Checked, 1, 0))
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                intDevID = dev.StealthWrite(IIf(chkStealth.Checked, 1, 0), IIf(chkVibration.Checked, 1, 0))
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                intDevID = dev.BuzzerWrite(IIf(rdoBuzzerHigh.Checked, 1, 0))
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                ' A beep time of 0.5 is sent as 0, and any other value is converted with CInt, so
                ' 3 is sent as 3.
                intDevID = dev.SetConfirmationBeepWrite(cmbBeep.SelectedIndex, CInt(IIf(nudBeepTime.Value = 0.5, 0, nudBeepTime.Value)))
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                ' The NCI flag is written only when the device's NCItype value is not -1.
                If dev.NCItype <> -1 Then
                    intDevID = dev.NCItypeWrite(IIf(chkNCI.Checked, 1, 0))
                    If intDevID <> 0 Then
                        res_code = -1
                        GoTo CloseDB
                    End If
                End If

                ' TWA is reused here as a scratch integer for several unrelated settings.
                TWA = CInt(nudCalInterval.Value)
                intDevID = dev.CalibrationIntervalWrite(TWA)
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                intDevID = dev.CalibrationReminderWrite(IIf(chkCalLimitDisp.Checked, 1, 0))
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                ' The three limit-type radio buttons map to 0, 1 and 2 for Enable, Disable and
                ' None. The bump and notice blocks below use the same mapping.
                If rdoCalLimitTypeEnable.Checked Then
                    TWA = 0
                ElseIf rdoCalLimitTypeDisable.Checked Then
                    TWA = 1
                ElseIf rdoCalLimitTypeNone.Checked Then
                    TWA = 2
                End If

                intDevID = dev.CalibrationPeriodCheckMethodWrite(TWA)
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                intDevID = dev.BumpIntervalWrite(CInt(nudBumpInterval.Value))
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                intDevID = dev.BumpReminderWrite(IIf(chkBumpRemainder.Checked, 1, 0))
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                If rdoBumpLimitTypeEnable.Checked Then
                    TWA = 0
                ElseIf rdoBumpLimitTypeDisable.Checked Then
                    TWA = 1
                ElseIf rdoBumpLimitTypeNone.Checked Then
                    TWA = 2
                End If

                intDevID = dev.BumpPeriodCheckMethodWrite(TWA)
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                ' NoticeWrite takes three values in fixed order: the interval, the on/off flag,
                ' and the limit type.
                HCTableNo(0) = CInt(nudNoticeInterval.Value)
                HCTableNo(1) = IIf(chkNotice.Checked, 1, 0)
                If rdoNoticeLimitTypeEnable.Checked Then
                    TWA = 0
                ElseIf rdoNoticeLimitTypeDisable.Checked Then
                    TWA = 1
                ElseIf rdoNoticeLimitTypeNone.Checked Then
                    TWA = 2
                End If
                HCTableNo(2) = TWA
                intDevID = dev.NoticeWrite(HCTableNo)
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                intDevID = dev.BumpCondWrite(CInt(nudBumpTime.Value), CInt(nudBumpThreshold.Value), CInt(nudCalAfterBump.Value), IIf(chkCalAfterBump.Checked, 1, 0))
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                intDevID = dev.AnyTimeIrDAWrite(IIf(chkIrDAAnytime.Checked, 1, 0))
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                intDevID = dev.IDVisibleOnOffWrite(IIf(chkIDDisp.Checked, 1, 0))
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                intDevID = dev.LaunchBreakOnOffWrite(IIf(chkLunchBreak.Checked, 1, 0))
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                intDevID = dev.KeySoundWrite(IIf(chkKeyTone.Checked, 1, 0))
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                intDevID = dev.DispSettingWrite(IIf(chkDModeSetting.Checked, 1, 0))
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                intDevID = dev.AutoZeroWrite(IIf(chkAutoZero.Checked, 1, 0))
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                TWA = IIf(chkDemanZero.Checked, 1, 0)
                intDevID = dev.DemandZeroWrite(TWA)
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                intDevID = dev.InitialGoWrite(IIf(chkBumpInitialGo.Checked, 1, 0), IIf(chkCalInitialGo.Checked, 1, 0))
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                intDevID = dev.PumpOffDisplayWrite(IIf(chkDispPumpOff.Checked, 1, 0))
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                'GX-5000
                intDevID = dev.WriteBuzzerSilence(IIf(chkXA.Checked, 1, 0))
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                ' The leak settings are written only when the device's LeakDispType is not -1 and
                ' a leak type is selected in cmbLeak. The same condition guards WriteLeakDispType
                ' below.
                If dev.LeakDispType <> -1 And cmbLeak.SelectedIndex <> -1 Then
                    intDevID = dev.LeakWrite(IIf(chkLeak.Checked, 1, 0), dudFs.SelectedIndex, IIf(chkLeakBuzzer.Checked, 1, 0))
                    If intDevID <> 0 Then
                        res_code = -1
                        GoTo CloseDB
                    End If
                End If

                intDevID = dev.UserPasswordSetWrite(IIf(chkUserPassword.Checked, 1, 0), txtUserPassword.Text)
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                intDevID = dev.PasswordSetWrite(IIf(chkMaintePassword.Checked, 1, 0), txtMaintePassword.Text)
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                intDevID = dev.PasswordProtectWrite(IIf(chkPasswordProtection.Checked, 1, 0))
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                intDevID = dev.IntervalTrendCycleWrite(CInt(nudSamInterval.Value))
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                TWA = IIf(chkLogOverwirte.Checked, 1, 0)
                intDevID = dev.DataLogOverwriteOnOffWrite(TWA)
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                intDevID = dev.ENWrite(IIf(chkEN.Checked, 1, 0))
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                If dev.LeakDispType <> -1 And cmbLeak.SelectedIndex <> -1 Then
                    intDevID = dev.WriteLeakDispType(cmbLeak.SelectedIndex)

                    If intDevID <> 0 Then
                        res_code = -1
                        GoTo CloseDB
                    End If
                Else
                    ' When that condition fails, Message701 is logged and the method continues
                    ' without failing.
                    Dim ErrorMessage3 As String = g_ClsAppMessage.GetMessage("Message701")
                    g_MainForm.WriteLogList(1, ErrorMessage3)
                End If

                ' The station list is written only when m_StationIDRead is set. Each entry comes
                ' from column 1 of dgvStation, and the string array overload of StationIDWrite is
                ' used.
                If m_StationIDRead Then
                    ReDim aSrcName(dgvStation.Rows.Count - 1)
                    For hc = 0 To dgvStation.Rows.Count - 1
                        aSrcName(hc) = CStr(dgvStation(1, hc).Value)
                    Next hc

                    intDevID = dev.StationIDWrite(aSrcName)
                    If intDevID <> 0 Then
                        res_code = -1
                        GoTo CloseDB
                    End If
                End If

                ' The user list follows the same pattern, using dgvUser and m_UserIDRead.
                If m_UserIDRead Then
                    ReDim aSrcName(dgvUser.Rows.Count - 1)
                    For hc = 0 To dgvUser.Rows.Count - 1
                        aSrcName(hc) = CStr(dgvUser(1, hc).Value)
                    Next hc

                    intDevID = dev.UserIDWrite(aSrcName)
                    If intDevID <> 0 Then
                        res_code = -1
                        GoTo CloseDB
                    End If
                End If
                ' The serial number from the text box is written after all other settings, and
                ' EEPROMWrite follows it.
                intDevID = dev.SerialNumberWrite(txtSerialNo.Text)
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                intDevID = dev.EEPROMWrite()
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If

                dtStartTime = Now
                ' Waits about three seconds after the EEPROM write. The loop sleeps in 10 ms steps
                ' and calls DoEvents so the window stays responsive.
                Do While DateDiff(DateInterval.Second, dtStartTime, Now) < 3
                    System.Threading.Thread.Sleep(10)
                    System.Windows.Forms.Application.DoEvents()
                Loop

                Dim bSaveDefault As Boolean = chkSaveDefault.Checked  '↓二つのチェックボックスが変更前に消えてしまうため
                Dim bAsAlarmDefaultflg As Boolean = chkAsAlarmDefault.Checked

                ' Saving factory settings takes priority: alarm settings are saved only when the
                ' default box is unchecked and the alarm-default box is checked. Each save is
                ' followed by the same three-second wait.
                If bSaveDefault Then
                    intDevID = dev.SaveFactorySettings()
                    If intDevID <> 0 Then
                        res_code = -1
                        GoTo CloseDB
                    End If

                    dtStartTime = Now
                    Do While (DateDiff(DateInterval.Second, dtStartTime, Now) < 3)
                        System.Threading.Thread.Sleep(10)
                        System.Windows.Forms.Application.DoEvents()
                    Loop
                End If

                If bSaveDefault = False And bAsAlarmDefaultflg = True Then
                    intDevID = dev.SaveAlarmSettings()
                    If intDevID <> 0 Then
                        res_code = -1
                        GoTo CloseDB
                    End If

                    dtStartTime = Now
                    Do While (DateDiff(DateInterval.Second, dtStartTime, Now) < 3)
                        System.Threading.Thread.Sleep(10)
                        System.Windows.Forms.Application.DoEvents()
                    Loop
                End If

                '2010/09/30 すべてのセンサの各データを読む。
                intDevID = CType(dev.Cradle, SDMBASE).ReGet()
                ' ReGet asks the cradle to re-read the data for every sensor; a nonzero status
                ' still counts as a device failure.
                If intDevID <> 0 Then
                    res_code = -1
                    GoTo CloseDB
                End If
                '2010/09/30 すべてのセンサの各データを読む。


                Dim adtLogReadTo As DateTime = Now.AddSeconds(3)
                ' Pauses for three seconds, measured against a fixed deadline rather than with
                ' DateDiff.
                Do
                    System.Threading.Thread.Sleep(10)
                    System.Windows.Forms.Application.DoEvents()
                Loop Until Now > adtLogReadTo

                ' From here on, a failure counts as a database failure.
                res_code = -9

                ' Serializes the database phase with any other code that locks on the same
                ' interned string literal.
                SyncLock "<db-password>"
                    'Delete data from db
                    cDB = New OleDbCon(g_Setting.DataLocation, "<db-password>", 1000, 10)

                    ' g_deviceID is read and incremented while the lock is held.
                    Dim idNo As Long = g_deviceID
                    g_deviceID += 1
                    cDB.BeginTrans()
                    Try
                        ' getLastDataIds runs on the open connection inside the transaction,
                        ' before any rows are deleted.
                        dev.getLastDataIds(cDB)

                        Dim SqlStmt As String

                        ' Rows keyed by Id are deleted from IDS, PORT and GXFORCE before the new
                        ' log is inserted. These steps all share one transaction, so a rollback
                        ' restores the deleted rows.
                        SqlStmt = "DELETE"
                        SqlStmt = SqlStmt & " FROM IDS"
                        SqlStmt = SqlStmt & " WHERE ID = " & Id
                        cDB.ExecuteSql(SqlStmt)

                        SqlStmt = "DELETE"
                        SqlStmt = SqlStmt & " FROM PORT"
                        SqlStmt = SqlStmt & " WHERE ID = " & Id
                        cDB.ExecuteSql(SqlStmt)

                        '2014/08/14 ADD START
                        SqlStmt = "DELETE"
                        SqlStmt = SqlStmt & " FROM GXFORCE"
                        SqlStmt = SqlStmt & " WHERE ID = " & Id
                        cDB.ExecuteSql(SqlStmt)
                        '2014/08/14 ADD END

                        dev.InsertDeviceLog(1, Id, cDB, Now)
                        ' A successful write clears a failure status on the cradle and refreshes
                        ' the main device list.
                        If dev.Cradle.CradleStatus = BaseCradle.EnumStatus.STS_FAILURE Then
                            dev.Cradle.CradleStatus = BaseCradle.EnumStatus.STS_NORMAL
                            g_MainForm.RefreshDeviceList()
                        End If

                        g_MainForm.WriteLogList(2, "Write to " & Trim(txtSerialNo.Text) & " end")
                        cDB.CommitTrans()
                    Catch ee As System.Threading.ThreadAbortException
                    Catch ex As Exception
                        ' Any database error is logged with its stack trace, and the transaction
                        ' is rolled back. The error message is then shown and the method leaves
                        ' with -9, while the Finally block still disconnects.
                        g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                        cDB.RollbackTrans()
                        Dim st As String = g_ClsAppMessage.GetMessage("Message568")
                        g_MainForm.WriteLogList(1, st)
                        res_code = -9
                        GoTo CloseDB
                    End Try
                    g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, "SyncLock end SettingDeviceAndInsertDeviceLog " + Trim(txtSerialNo.Text))
                End SyncLock

                ' This line is reached only when every device and database step has succeeded.
                res_code = 0

            Catch ex As Exception
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
                ' An exception before res_code was set to -9 leaves it at 0 here and becomes -1.
                ' An exception after that point keeps -9.
                If res_code = 0 Then
                    res_code = -1
                End If
            Finally
                ' cDB is created only inside the lock, so the earlier device failures reach here
                ' with Nothing and skip Disconnect.
                If Not cDB Is Nothing Then
                    cDB.Disconnect()
                End If
            End Try
        End If
' Every failure path jumps to this label, and the value returned is whatever res_code last held.
CloseDB:

        Return res_code

    End Function


End Class
