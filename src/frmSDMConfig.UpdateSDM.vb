' Pushes the settings edited on this form to the cradle found at m_port, comparing each group of
' control values or form-level edit buffers with the matching property on the cradle object and
' calling the matching write method only when something differs. The clock is the exception and is
' written on every call. Each write returns a status, and a non-zero status stores one localized
' failure message naming the cradle address while the remaining writes continue. The cylinder and
' cylinder-gas records are written between CylinderCtrl("S") and CylinderCtrl("E"). After all
' writes, ReGet is called, the cradle object is passed to the settings file update, and at most
' one log entry is added if anything failed.
Option Explicit On
Imports DockingE2.General
Imports DockingE2.LanguageManager

Partial Public Class frmSDMConfig
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Comparisons read myCradle's properties as they are at call time, so a value is sent only
    ''' when the form differs from what the object holds. Any exception ends the sequence early.
    ''' </summary>
    Private Function UpdateSDM() As Integer


        ' Holds the failure message for the log; it stays empty when every write returns 0.
        Dim vData As String = ""
        ' This lookup sits outside the Try. If it returns Nothing, the first member call below
        ' throws inside the Try and is logged there.
        Dim myCradle As SDMBASE = g_Cradles.CradleByPort(m_port)
        Try

            ' The cradle clock is set to the PC's current time without any comparison, so every
            ' save also resyncs the time.
            Dim iRet As Integer = myCradle.DateTimeWrite(Now)

            ' Every failure sets vData to the same formatted text built from the cradle address,
            ' so later failures just overwrite it. However many writes fail, only one log line
            ' results.
            If iRet <> 0 Then vData = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), myCradle.Address, "", "")


            Dim itmp As Integer
            Dim itmp1 As Integer
            Dim bChanged As Boolean
            Dim sTmp As String
            ' The combo's position is stored directly as the auto type code, so the item order in
            ' cmbAutomatic must match the codes the cradle uses.
            itmp = cmbAutomatic.SelectedIndex
            If itmp <> myCradle.AutoType Then
                iRet = myCradle.AutoTypeWrite(itmp)
                If iRet <> 0 Then vData = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), myCradle.Address, "", "")
            End If

            itmp = dtpExecTime.Value.Hour
            itmp1 = dtpExecTime.Value.Minute
            ' If either the hour or the minute differs, both are written together; seconds from
            ' the picker are ignored.
            If itmp <> myCradle.AutoTime.Data1 Or itmp1 <> myCradle.AutoTime.Data2 Then
                iRet = myCradle.AutoTimeWrite(itmp, itmp1)
                If iRet <> 0 Then vData = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), myCradle.Address, "", "")
            End If

            ' Builds seven 0/1 flags, Sunday first, joined by commas. For example, Sunday and
            ' Wednesday checked gives "1,0,0,1,0,0,0". The string is compared as text with
            ' AutoWeekly, so that property must use the same layout.
            sTmp = ""
            sTmp &= CStr(IIf(chkSun.Checked, 1, 0)) & ","
            sTmp &= CStr(IIf(chkMon.Checked, 1, 0)) & ","
            sTmp &= CStr(IIf(chkTue.Checked, 1, 0)) & ","
            sTmp &= CStr(IIf(chkWed.Checked, 1, 0)) & ","
            sTmp &= CStr(IIf(chkThu.Checked, 1, 0)) & ","
            sTmp &= CStr(IIf(chkFri.Checked, 1, 0)) & ","
            sTmp &= CStr(IIf(chkSat.Checked, 1, 0))

            If sTmp <> myCradle.AutoWeekly Then
                iRet = myCradle.AutoWeeklyWrite(sTmp)
                If iRet <> 0 Then vData = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), myCradle.Address, "", "")
            End If

            '===Bump Set
            bChanged = False
            ' Any one of the nine bump values differing sends all nine in a single
            ' BumpSettingWrite, so unchanged values are rewritten along with the changed one.
            If nudBumpAirFlush.Value <> myCradle.BumpTestAirTime1 Then bChanged = True
            If nudBumpGas.Value <> myCradle.BumpTestGasTime Then bChanged = True
            If nudBumpAirPurge.Value <> myCradle.BumpTestAirTime2 Then bChanged = True
            If nudTolerance.Value <> myCradle.BumpTestThreshold Then bChanged = True
            If myCradle.BumpTestFail2Cal <> IIf(chkBump2cal.Checked = True, 1, 0) Then bChanged = True
            If myCradle.CheckAlarmAfterBumpTest <> IIf(chkBump2AlarmCheck.Checked = True, 1, 0) Then bChanged = True
            If myCradle.FastBump <> IIf(chkFastBump.Checked = True, 1, 0) Then bChanged = True
            If myCradle.AutoBumpPastDue <> IIf(chkAutoBumpPast.Checked = True, 1, 0) Then bChanged = True
            If myCradle.AutoBump <> IIf(chkAutoBump.Checked = True, 1, 0) Then bChanged = True
            If bChanged Then
                ' The argument order, with fast bump before the alarm check, differs from the
                ' comparison order above and must follow BumpSettingWrite's parameters.
                ' Convert.ToInt32 rounds a Decimal to the nearest integer, with ties going to
                ' even.
                iRet = myCradle.BumpSettingWrite(
            Convert.ToInt32(nudBumpAirFlush.Value),
            Convert.ToInt32(nudBumpGas.Value),
            Convert.ToInt32(nudBumpAirPurge.Value),
            Convert.ToInt32(nudTolerance.Value),
            IIf(chkBump2cal.Checked, 1, 0),
            IIf(chkFastBump.Checked, 1, 0),
            IIf(chkBump2AlarmCheck.Checked, 1, 0),
            IIf(chkAutoBumpPast.Checked, 1, 0),
            IIf(chkAutoBump.Checked, 1, 0))
                If iRet <> 0 Then vData = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), myCradle.Address, "", "")
            End If

            '===DownLoad and Operation
            itmp = CInt(nudDownLoadInterval.Value)
            ' Each of the following single-value settings is written on its own, so a failure in
            ' one does not stop the others.
            If itmp <> myCradle.DownloadCycle Then
                iRet = myCradle.DownloadCycleWrite(itmp)
                If iRet <> 0 Then vData = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), myCradle.Address, "", "")
            End If


            itmp = cmbAutoDownload.SelectedIndex
            If itmp <> myCradle.AutoDownload Then
                iRet = myCradle.AutoDownloadWrite(itmp)
                If iRet <> 0 Then vData = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), myCradle.Address, "", "")
            End If

            itmp = CInt(nudPoff.Value)
            If itmp <> myCradle.AutoPowerOffTime Then
                iRet = myCradle.AutoPowerOffTimeWrite(itmp)
                If iRet <> 0 Then vData = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), myCradle.Address, "", "")
            End If

            itmp = CInt(nudPoffPASS.Value)
            If itmp <> myCradle.PassPowerOffTime Then
                iRet = myCradle.PassPowerOffTimeWrite(itmp)
                If iRet <> 0 Then vData = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), myCradle.Address, "", "")
            End If

            ' rdoON being checked is what turns manual download on; any other radio state is
            ' treated as off.
            Dim bTmp As Boolean = rdoON.Checked
            If bTmp <> myCradle.ManualDownload Then
                iRet = myCradle.ManualDownloadWrite(bTmp)
                If iRet <> 0 Then vData = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), myCradle.Address, "", "")
            End If

            '===============Password=================
            itmp = CInt(IIf(chkPassword.Checked, 1, 0))
            sTmp = txtPassword.Text
            ' A change to either the on/off flag or the password text resends both together.
            If itmp <> myCradle.PasswordOnOff OrElse sTmp <> myCradle.Password Then
                iRet = myCradle.PasswordSetWrite(itmp, txtPassword.Text)
                If iRet <> 0 Then vData = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), myCradle.Address, "", "")
            End If

            '==========CalibrationAirTime1================
            bChanged = False
            ' Eight calibration values, including the CO2 zero selection index, are compared and
            ' written as one group in the same way as the bump settings.
            If myCradle.CalibrationAirTime1 <> nudCalAirFlush.Value Then bChanged = True
            If myCradle.CalibrationGasTime <> nudCalGas.Value Then bChanged = True
            If myCradle.CalibrationAirTime2 <> nudCalAirPurge.Value Then bChanged = True
            If IIf(chkCal2AlarmCheck.Checked, 1, 0) <> myCradle.CheckAlarmAfterCalibration Then bChanged = True
            If IIf(chkAutoCalPast.Checked, 1, 0) <> myCradle.AutoCalPastDue Then bChanged = True
            If IIf(chkAutoCalibration.Checked, 1, 0) <> myCradle.AutoCalibration Then bChanged = True
            If IIf(chkManualCal.Checked, 1, 0) <> myCradle.ManualCal Then bChanged = True

            If cmbCO2Zero.SelectedIndex <> myCradle.CO2ZeroType Then bChanged = True


            If bChanged Then
                iRet = myCradle.CalSettingWrite(
            Convert.ToInt32(nudCalAirFlush.Value),
            Convert.ToInt32(nudCalGas.Value),
            Convert.ToInt32(nudCalAirPurge.Value),
            IIf(chkCal2AlarmCheck.Checked, 1, 0),
            IIf(chkAutoCalPast.Checked, 1, 0),
            IIf(chkAutoCalibration.Checked, 1, 0),
            IIf(chkManualCal.Checked, 1, 0),
            cmbCO2Zero.SelectedIndex
            )
                If iRet <> 0 Then vData = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), myCradle.Address, "", "")
            End If

            '==========================IP Address Setting========================
            itmp = CInt(IIf(chkDHCP.Checked, 1, 0))
            ' Static address fields are written only when DHCP is unchecked. With DHCP checked,
            ' txtIP, txtSubnet and txtDGateway are ignored.
            If itmp = 0 Then

                sTmp = txtIP.Text
                If sTmp <> myCradle.IPaddress Then
                    iRet = myCradle.IPaddressWrite(sTmp)
                    If iRet <> 0 Then vData = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), myCradle.Address, "", "")
                End If

                sTmp = txtSubnet.Text
                If sTmp <> myCradle.Subnetmusk Then
                    iRet = myCradle.SubnetmuskWrite(sTmp)
                    If iRet <> 0 Then vData = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), myCradle.Address, "", "")
                End If

                sTmp = txtDGateway.Text
                If sTmp <> myCradle.DefaultGateway Then
                    iRet = myCradle.DefaultGatewayWrite(sTmp)
                    If iRet <> 0 Then vData = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), myCradle.Address, "", "")
                End If

            End If


            ' The DHCP flag is written after the static address fields. Switching to static
            ' therefore sends the addresses before the flag changes.
            If itmp <> myCradle.DHCP Then
                iRet = myCradle.DHCPWrite(itmp)
                If iRet <> 0 Then vData = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), myCradle.Address, "", "")

            End If


            '================Mail From To===========
            sTmp = Trim(m_FromToWrite.SendFrom)
            ' Both sides are trimmed before comparing, so leading or trailing spaces alone cause
            ' no write. False selects the sender address and True the recipient, and each is
            ' written separately.
            If sTmp <> Trim(myCradle.MailFromTo.SendFrom) Then
                iRet = myCradle.MailFromToWrite(False, sTmp)
                If iRet <> 0 Then vData = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), myCradle.Address, "", "")
            End If
            sTmp = Trim(m_FromToWrite.SendTo)
            If sTmp <> Trim(myCradle.MailFromTo.SendTo) Then
                iRet = myCradle.MailFromToWrite(True, sTmp)
                If iRet <> 0 Then vData = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), myCradle.Address, "", "")
            End If

            '=======================================Mail Log Setting
            bChanged = False
            ' If any of the four mail log fields differs, the whole m_mailWrite structure is
            ' passed in one call.
            If m_mailWrite.OnlyFail <> myCradle.MailSetting.OnlyFail Then bChanged = True
            If m_mailWrite.SendMail <> myCradle.MailSetting.SendMail Then bChanged = True
            If m_mailWrite.ServerIP <> myCradle.MailSetting.ServerIP Then bChanged = True
            If m_mailWrite.TimeZone <> myCradle.MailSetting.TimeZone Then bChanged = True
            If bChanged Then
                iRet = myCradle.MailSettingWrite(m_mailWrite)
                If iRet <> 0 Then vData = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), myCradle.Address, "", "")
            End If

            '==========================Net Time Setting==========================
            bChanged = False

            ' Same pattern as the mail settings: any of the five fields differing sends the whole
            ' m_NetTimeWrite structure.
            If m_NetTimeWrite.Enabled <> myCradle.NetTimeSetting.Enabled Then bChanged = True
            If m_NetTimeWrite.hour <> myCradle.NetTimeSetting.hour Then bChanged = True
            If m_NetTimeWrite.min <> myCradle.NetTimeSetting.min Then bChanged = True
            If m_NetTimeWrite.ServerIP <> myCradle.NetTimeSetting.ServerIP Then bChanged = True
            If m_NetTimeWrite.TimeZone <> myCradle.NetTimeSetting.TimeZone Then bChanged = True

            If bChanged Then
                iRet = myCradle.NetTimeSettingWrite(m_NetTimeWrite)
                If iRet <> 0 Then vData = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), myCradle.Address, "", "")
            End If


            '=================Cylinder============================

            iRet = myCradle.CylinderCtrl("S")
            ' CylinderCtrl("S") opens the block of cylinder writes, and CylinderCtrl("E") below
            ' closes it. Both are sent even when no cylinder or gas entry changed.
            If iRet <> 0 Then vData = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), myCradle.Address, "", "")

            ' The twelve cylinder slots are 0-based here and are sent 1-based through
            ' CylinderWrite.
            For itmp = 0 To 11
                With m_EditCylinder(itmp)
                    ' The Then branch is intentionally empty: a record is written only when at
                    ' least one of its fifteen fields differs. AndAlso stops comparing at the
                    ' first mismatch.
                    If .CylinderName = myCradle.Cylinder(itmp).CylinderName AndAlso _
                    .PNo = myCradle.Cylinder(itmp).PNo AndAlso _
                    .SNo = myCradle.Cylinder(itmp).SNo AndAlso _
                    .YYYMMDD = myCradle.Cylinder(itmp).YYYMMDD AndAlso _
                    .valid = myCradle.Cylinder(itmp).valid AndAlso _
                    .RealGas = myCradle.Cylinder(itmp).RealGas AndAlso _
                    .AirFlush = myCradle.Cylinder(itmp).AirFlush AndAlso _
                    .AirPurge = myCradle.Cylinder(itmp).AirPurge AndAlso _
                    .BumpGasSuction = myCradle.Cylinder(itmp).BumpGasSuction AndAlso _
                    .CalGasSuction = myCradle.Cylinder(itmp).CalGasSuction AndAlso _
                    .GasRetentionSuction = myCradle.Cylinder(itmp).GasRetentionSuction AndAlso _
                    .GasResidenceTime = myCradle.Cylinder(itmp).GasResidenceTime AndAlso _
                    .SH = myCradle.Cylinder(itmp).SH AndAlso _
                    .SHupperlimit = myCradle.Cylinder(itmp).SHupperlimit AndAlso _
                    .SHunderlimit = myCradle.Cylinder(itmp).SHunderlimit Then
                    Else
                        ' The record is fixed-width and comma-separated: text fields are padded
                        ' right and numeric fields padded left. PadRight never truncates, so a
                        ' name longer than 10 characters stays longer in the record.
                        sTmp = .CylinderName.PadRight(10) & ","
                        sTmp &= .PNo.PadRight(20) & ","
                        sTmp &= .SNo.PadRight(20) & ","
                        ' The date is sent as the last three digits of the year followed by a
                        ' two-digit month and a two-digit day, seven characters in all.
                        sTmp &= Strings.Right(CStr(DateAndTime.Year(.YYYMMDD)), 3) & Strings.Format(.YYYMMDD, "MMdd") & ","
                        sTmp &= CStr(IIf(.valid, 1, 0)) & ","
                        sTmp &= CStr(IIf(.RealGas, 1, 0)) & ","

                        sTmp &= CStr(.AirFlush).PadLeft(3) & ","
                        sTmp &= CStr(.AirPurge).PadLeft(3) & ","
                        sTmp &= CStr(.BumpGasSuction).PadLeft(3) & ","
                        sTmp &= CStr(.CalGasSuction).PadLeft(3) & ","
                        sTmp &= CStr(.GasRetentionSuction).PadLeft(3) & ","
                        sTmp &= CStr(.GasResidenceTime).PadLeft(3) & ","
                        sTmp &= CStr(IIf(.SH, 1, 0)) & ","
                        ' These limits are already strings and are only left-padded to 9.
                        sTmp &= (.SHupperlimit).PadLeft(9) & ","
                        sTmp &= (.SHunderlimit).PadLeft(9)

                        iRet = myCradle.CylinderWrite(itmp + 1, sTmp)
                        If iRet <> 0 Then vData = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), myCradle.Address, "", "")
                    End If
                End With
            Next

            ' Twelve cylinders with six gas entries each; both indexes are sent 1-based, and an
            ' entry is written only if its name, concentration, unit or allowance differs.
            For iL As Integer = 0 To 11
                For [iS] As Integer = 0 To 5
                    Dim cg As SDMBASE.strCylinderGas = myCradle.CylinderGas(iL, [iS])
                    If m_EditCylinderGas(iL, [iS]).GasName = cg.GasName AndAlso _
                    m_EditCylinderGas(iL, [iS]).concentration = cg.concentration AndAlso _
                    m_EditCylinderGas(iL, [iS]).unit = cg.unit AndAlso _
                    m_EditCylinderGas(iL, [iS]).allowance = cg.allowance Then
                    Else
                        sTmp = m_EditCylinderGas(iL, [iS]).GasName.PadRight(10)
                        ' The concentration is formatted by GasValueAtFormatSendPoint, then
                        ' left-padded to 10 characters.
                        sTmp &= "," & CStr(g_ClsOther.GasValueAtFormatSendPoint(True, m_EditCylinderGas(iL, [iS]).concentration, 4, 5)).PadLeft(10)
                        sTmp &= "," & m_EditCylinderGas(iL, [iS]).unit.PadRight(4)

                        sTmp &= "," & CStr(m_EditCylinderGas(iL, [iS]).allowance).PadLeft(3)

                        iRet = myCradle.CylinderGasWrite(iL + 1, [iS] + 1, sTmp)
                        If iRet <> 0 Then vData = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), myCradle.Address, "", "")

                    End If
                Next
            Next

            ' Closes the block opened by CylinderCtrl("S"). Its failure is recorded like any other
            ' write.
            iRet = myCradle.CylinderCtrl("E")
            If iRet <> 0 Then vData = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), myCradle.Address, "", "")


            '========================Language==========================

            itmp = cmbLanguage.SelectedIndex
            ' cmbLanguage's index is used as the cradle language code, so the item order must
            ' match.
            If itmp <> myCradle.Language Then
                iRet = myCradle.LanguageWrite(itmp)
                If iRet <> 0 Then vData = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), myCradle.Address, "", "")

            End If

            ' The contrast value comes from nudUL.
            itmp = CInt(nudUL.Value)
            If itmp <> myCradle.contrast Then
                iRet = myCradle.contrastWrite(itmp)
                If iRet <> 0 Then vData = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), myCradle.Address, "", "")

            End If

            '=========================Inlet============================
            itmp = 0
            itmp1 = cmbICgas1.SelectedIndex
            ' Four inlets are handled in turn: index 0 to 3 is compared with Inlet(itmp), and
            ' InletWrite receives the 1-based number.
            If itmp1 <> myCradle.Inlet(itmp) Then
                iRet = myCradle.InletWrite(itmp + 1, itmp1)
                If iRet <> 0 Then vData = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), myCradle.Address, "", "")

            End If

            itmp = 1
            itmp1 = cmbICgas2.SelectedIndex
            If itmp1 <> myCradle.Inlet(itmp) Then
                iRet = myCradle.InletWrite(itmp + 1, itmp1)
                If iRet <> 0 Then vData = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), myCradle.Address, "", "")


            End If

            itmp = 2
            itmp1 = cmbICgas3.SelectedIndex
            If itmp1 <> myCradle.Inlet(itmp) Then
                iRet = myCradle.InletWrite(itmp + 1, itmp1)
                If iRet <> 0 Then vData = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), myCradle.Address, "", "")


            End If

            itmp = 3
            itmp1 = cmbICbase.SelectedIndex
            If itmp1 <> myCradle.Inlet(itmp) Then
                iRet = myCradle.InletWrite(itmp + 1, itmp1)
                If iRet <> 0 Then vData = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), myCradle.Address, "", "")

            End If

            '========================Internal Waring=====================
            bChanged = False
            ' Each check starts with Not bChanged, so the comparisons stop after the first
            ' difference. All three pairs are sent together anyway.
            If Not bChanged AndAlso chkIW1.Checked <> myCradle.noticeDays.Bump.OnOff Then bChanged = True
            If Not bChanged AndAlso nudIW1.Value <> myCradle.noticeDays.Bump.RemainingDays Then bChanged = True
            If Not bChanged AndAlso chkIW2.Checked <> myCradle.noticeDays.Calibration.OnOff Then bChanged = True
            If Not bChanged AndAlso nudIW2.Value <> myCradle.noticeDays.Calibration.RemainingDays Then bChanged = True
            If Not bChanged AndAlso chkIW3.Checked <> myCradle.noticeDays.Cylinder.OnOff Then bChanged = True
            If Not bChanged AndAlso nudIW3.Value <> myCradle.noticeDays.Cylinder.RemainingDays Then bChanged = True

            If bChanged Then
                sTmp = ""
                ' Example: IW1 on with 30 days, IW2 off with 7 days, and IW3 on with 14 days gives
                ' "1, 30,0,  7,1, 14", with day counts left-padded to three characters.
                sTmp &= IIf(chkIW1.Checked, "1", "0")
                sTmp &= "," & CStr(nudIW1.Value).PadLeft(3, CChar(" "))
                sTmp &= "," & IIf(chkIW2.Checked, "1", "0")
                sTmp &= "," & CStr(nudIW2.Value).PadLeft(3, CChar(" "))
                sTmp &= "," & IIf(chkIW3.Checked, "1", "0")
                sTmp &= "," & CStr(nudIW3.Value).PadLeft(3, CChar(" "))
                iRet = myCradle.noticeDaysWrite(sTmp)
                If iRet <> 0 Then vData = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), myCradle.Address, "", "")
            End If

            '=========================Date Format
            itmp = cmbDateFormat.SelectedIndex
            ' cmbDateFormat's index is sent as the date format code.
            If itmp <> myCradle.DateFormat Then
                iRet = myCradle.DateFormatWrite(itmp)
                If iRet <> 0 Then vData = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), myCradle.Address, "", "")
            End If


            ' Called after every write so that whatever it refreshes on myCradle is in place
            ' before the cradle object goes to UpdateSDMCurrentFile.
            iRet = myCradle.ReGet()
            If iRet <> 0 Then vData = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message573"), myCradle.Address, "", "")

            g_Setting.UpdateSDMCurrentFile(myCradle)

            ' A log entry is added only if some write or ReGet returned non-zero; the text is the
            ' last failure message stored.
            If vData <> "" Then g_MainForm.WriteLogList(1, vData)

            Return 0

        Catch ex As Exception
            ' The exception is logged with its stack trace and not rethrown. Writes after the
            ' failing point, ReGet, the settings file update and the failure log entry are all
            ' skipped.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
        End Try

    End Function
End Class
