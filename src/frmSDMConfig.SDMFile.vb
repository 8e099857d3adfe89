Imports DockingE2.General

Partial Public Class frmSDMConfig
  Inherits System.Windows.Forms.Form

  '********************************************************************************
  '機能      :SDMファイル読込
  'パラメータ:filename SDMファイルパス
  '戻り値    :なし
  Private Sub SDMfileRead(ByVal filename As String)

    ' sData is reused for two different splits: first the comma-separated weekday flags, then each
    ' tab-separated cylinder and gas record.
    Dim sData() As String
    ' A single IniFile instance serves every read. Each call passes a section, a key, the default
    ' returned when the key is absent, and the file path.
    Dim iniFile As New IniFile
    Dim ret As String
    '-- Bump --
    nudBumpAirFlush.Value = CShort(iniFile.ReadValueFromIniFile("Bump", "BumpAirFlush", CStr(15), filename))
    ' There is no error handler in this method. A value outside a NumericUpDown's Minimum..Maximum
    ' throws, and reading stops at that line. Controls set above it keep their imported values,
    ' and btnImportSDMFile_Click catches the exception.
    nudBumpGas.Value = CShort(iniFile.ReadValueFromIniFile("Bump", "BumpGas", CStr(20), filename))
    nudBumpAirPurge.Value = CShort(iniFile.ReadValueFromIniFile("Bump", "BumpAirPurge", CStr(5), filename))
    nudTolerance.Value = CShort(iniFile.ReadValueFromIniFile("Bump", "Tolerance", CStr(50), filename))
    ' The stored text is converted implicitly to Boolean. SDMfileWrite stores CStr of the Checked
    ' state, "True" or "False", so those round-trip; any text that is not a Boolean form throws.
    chkBump2cal.Checked = iniFile.ReadValueFromIniFile("Bump", "Bump2cal", "False", filename)
    chkBump2AlarmCheck.Checked = iniFile.ReadValueFromIniFile("Bump", "Bump2AlarmCheck", "True", filename)
    chkAutoBump.Checked = iniFile.ReadValueFromIniFile("Bump", "AutoBump", "False", filename)
    chkFastBump.Checked = iniFile.ReadValueFromIniFile("Bump", "FastBump", "True", filename)
    chkAutoBumpPast.Checked = iniFile.ReadValueFromIniFile("Bump", "AutoBumpPastDue", "False", filename)

    '-- Cal --
    nudCalAirFlush.Value = CShort(iniFile.ReadValueFromIniFile("Calibration", "CalAirFlush", CStr(30), filename))
    nudCalGas.Value = CShort(iniFile.ReadValueFromIniFile("Calibration", "CalGas", CStr(90), filename))
    nudCalAirPurge.Value = CShort(iniFile.ReadValueFromIniFile("Calibration", "CalAirPurge", CStr(30), filename))
    chkCal2AlarmCheck.Checked = iniFile.ReadValueFromIniFile("Calibration", "Cal2AlarmCheck", "True", filename)
    ' The key must be spelled exactly as SDMfileWrite spells it, or an imported file silently
    ' falls back to the default "False".
    chkManualCal.Checked = iniFile.ReadValueFromIniFile("Calibration", "ManulaCal", "False", filename)
    chkAutoCalPast.Checked = iniFile.ReadValueFromIniFile("Calibration", "AutoCalPastDue", "False", filename)
    chkAutoCalibration.Checked = iniFile.ReadValueFromIniFile("Calibration", "AutoCalibration", "False", filename)
    ' Setting SelectedIndex throws if the stored index is outside the combo's item count. This
    ' also applies to the other combo indexes read from the file.
    cmbCO2Zero.SelectedIndex = CShort(iniFile.ReadValueFromIniFile("Calibration", "CO2ZeroAdjustment", CStr(0), filename))

    '-- Download --
    cmbAutoDownload.SelectedIndex = CShort(iniFile.ReadValueFromIniFile("Download", "AutoDownload", "0", filename))
    ' This interval is only enabled for editing when cmbAutoDownload's index is 2, but it is
    ' imported whatever the download mode is.
    nudDownLoadInterval.Value = CShort(iniFile.ReadValueFromIniFile("Download", "DownLoadInterval", "1", filename))
    ' Only the ON button is stored. False selects rdoOff, so one of the two radio buttons is
    ' always checked after import.
    If CBool(iniFile.ReadValueFromIniFile("Download", "ManualDownload", "False", filename)) Then
      rdoON.Checked = True
    Else
      rdoOff.Checked = True
    End If

    '-- PowerSaving --
    nudPoff.Value = CInt(iniFile.ReadValueFromIniFile("PowerSaving", "Poff", "600", filename))
    nudPoffPASS.Value = CInt(iniFile.ReadValueFromIniFile("PowerSaving", "PoffPASS", "15", filename))

    '-- Notice --
    chkIW1.Checked = iniFile.ReadValueFromIniFile("Notice", "BumpIcon", "True", filename)
    nudIW1.Value = CShort(iniFile.ReadValueFromIniFile("Notice", "BumpRemainingDays", "10", filename))
    chkIW2.Checked = iniFile.ReadValueFromIniFile("Notice", "CalIcon", "True", filename)
    nudIW2.Value = CShort(iniFile.ReadValueFromIniFile("Notice", "CalRemainingDays", "10", filename))
    chkIW3.Checked = iniFile.ReadValueFromIniFile("Notice", "CylinderIcon", "True", filename)
    nudIW3.Value = CShort(iniFile.ReadValueFromIniFile("Notice", "CylinderRemainingDays", "10", filename))

    '-- etc --
    chkPassword.Checked = iniFile.ReadValueFromIniFile("etc", "PasswordON", "True", filename)
    ' ret is reused by every section below for raw text before it is converted.
    ret = ""
    ret = iniFile.ReadValueFromIniFile("etc", "Password", "C8GsamzwkNIbeCiCFJS12I==", filename)
    ' The stored text goes through DecryptString with the same key string that SDMfileWrite passes
    ' to EncryptString.
    txtPassword.Text = DecryptString(ret, "l:y:egt2@")

    '-- Network --
    chkDHCP.Checked = iniFile.ReadValueFromIniFile("Network", "DHCP", "False", filename)
    ' Setting these Text properties raises TextChanged, which SettingModify_Changed turns into a
    ' modification unless m_DoNotExec is set; the import marks the form modified anyway.
    txtIP.Text = iniFile.ReadValueFromIniFile("Network", "IP", "0.0.0.0", filename)
    txtSubnet.Text = iniFile.ReadValueFromIniFile("Network", "Subnet", "0.0.0.0", filename)
    txtDGateway.Text = iniFile.ReadValueFromIniFile("Network", "DGateway", "0.0.0.0", filename)

    '-- Contrast --
    cmbLanguage.SelectedIndex = iniFile.ReadValueFromIniFile("Language", "Type", "0", filename)
    nudUL.Value = CShort(iniFile.ReadValueFromIniFile("etc", "Contrast", "25", filename))
    cmbDateFormat.SelectedIndex = iniFile.ReadValueFromIniFile("etc", "DateType", "0", filename)

    '-- Mail --
    m_mailWrite.SendMail = iniFile.ReadValueFromIniFile("Mail", "Enabled", "False", filename)
    m_mailWrite.ServerIP = iniFile.ReadValueFromIniFile("Mail", "ServerIP", "000.000.000.000", filename)
    m_mailWrite.TimeZone = iniFile.ReadValueFromIniFile("Mail", "TimeZone", "+0000", filename)
    m_FromToWrite.SendFrom = iniFile.ReadValueFromIniFile("Mail", "SendFrom", "", filename)
    m_FromToWrite.SendTo = iniFile.ReadValueFromIniFile("Mail", "SendTo", "", filename)

    '-- NetTime --
    m_NetTimeWrite.Enabled = iniFile.ReadValueFromIniFile("NetTime", "Enabled", "False", filename)
    m_NetTimeWrite.ServerIP = iniFile.ReadValueFromIniFile("NetTime", "ServerIP", "000.000.000.000", filename)
    m_NetTimeWrite.TimeZone = iniFile.ReadValueFromIniFile("NetTime", "TimeZone", "+0000", filename)
    ret = iniFile.ReadValueFromIniFile("NetTime", "ExecTime", "00:00", filename)
    ' Fixed positions are used: "07:05" gives hour 7 (characters 1-2) and min 5 (characters 4-5).
    ' This matches the zero-padded form SDMfileWrite produces; an unpadded "7:05" makes CInt fail
    ' on "7:".
    m_NetTimeWrite.hour = CInt(Mid$(ret, 1, 2))
    m_NetTimeWrite.min = CInt(Mid$(ret, 4, 2))

    '-- Automatic --
    cmbAutomatic.Text = iniFile.ReadValueFromIniFile("Automatic", "Execution", "", filename)
    ' The "HH:MM" text is handed to the DateTimePicker to parse.
    dtpExecTime.Text = iniFile.ReadValueFromIniFile("Automatic", "ExecTime", "00:00", filename)
    ret = iniFile.ReadValueFromIniFile("Automatic", "DayOfWeek", "0,0,0,0,0,0,0", filename)

    sData = Split(ret, vbTab)
    sData = Split(ret, ",")
    ' The string element is compared with the number 1 through numeric conversion. A weekday
    ' string with fewer than seven entries throws on the missing index.
    chkSun.Checked = IIf(sData(0) = 1, True, False)
    chkMon.Checked = IIf(sData(1) = 1, True, False)
    chkTue.Checked = IIf(sData(2) = 1, True, False)
    chkWed.Checked = IIf(sData(3) = 1, True, False)
    chkThu.Checked = IIf(sData(4) = 1, True, False)
    chkFri.Checked = IIf(sData(5) = 1, True, False)
    chkSat.Checked = IIf(sData(6) = 1, True, False)

    ' Reading stops at the first empty cylinder entry. Slots after it keep whatever m_EditCylinder
    ' already held; they are not cleared.
    For i As Integer = 0 To 11
      ret = iniFile.ReadValueFromIniFile("Cylinder", CStr(i + 1), "", filename)
      If ret = "" Then Exit For

      ' A cylinder record has 15 tab-separated fields, read as indexes 0..14. A shorter record
      ' throws, and the remaining cylinders and all gases stay unread.
      sData = Split(ret, vbTab)

      With m_EditCylinder(i)
        ' "---" is the placeholder SDMfileWrite uses for a blank name, so it turns back into an
        ' empty name here.
        .CylinderName = IIf(sData(0) = "---", "", sData(0))
        .PNo = sData(1)
        .SNo = sData(2)
        ' CDate parses the text that CStr produced on write; both follow the current culture's
        ' date format.
        .YYYMMDD = CDate(sData(3))
        .valid = sData(4)
        .RealGas = sData(5)
        .AirFlush = sData(6)
        .AirPurge = sData(7)
        .BumpGasSuction = sData(8)
        .CalGasSuction = sData(9)
        .GasRetentionSuction = sData(10)
        .GasResidenceTime = sData(11)
        .SH = sData(12)
        .SHupperlimit = sData(13)
        .SHunderlimit = sData(14)
      End With
    Next

    For i As Integer = 0 To 11
      For j As Integer = 0 To 5
        ' Each cylinder holds up to 6 gases. An empty entry ends only that cylinder's gas list;
        ' the outer loop goes on to the next cylinder.
        ret = iniFile.ReadValueFromIniFile("CylinderGas" & CStr((i + 1)), CStr((j + 1)), "", filename)
        If ret = "" Then Exit For

        ' A gas record has four fields: name, concentration, unit and allowance.
        sData = Split(ret, vbTab)

        With m_EditCylinderGas(i, j)
          .GasName = IIf(sData(0) = "---", "", sData(0))
          ' This is the same CSngComma conversion that dgvGas_CellValueChanged uses when a
          ' concentration is edited.
          .concentration = CSngComma(sData(1))
          .unit = sData(2)
          .allowance = CSngComma(sData(3))
        End With
      Next
    Next

    '-- Inlet --
    m_EDITInlet(0) = iniFile.ReadValueFromIniFile("Inlet", "GAS1", "0", filename)
    m_EDITInlet(1) = iniFile.ReadValueFromIniFile("Inlet", "GAS2", "0", filename)
    m_EDITInlet(2) = iniFile.ReadValueFromIniFile("Inlet", "GAS3", "0", filename)
    m_EDITInlet(3) = iniFile.ReadValueFromIniFile("Inlet", "base", "0", filename)

  End Sub

  '********************************************************************************
  '機能      :SDMファイル書込
  'パラメータ:filename SDMファイルパス
  '戻り値    :なし
  Private Sub SDMfileWrite(ByVal filename As String)

    Dim ret As String
    Dim iniFile As New IniFile

    '-- Bump --
    iniFile.WriteValueToIniFile("Bump", "BumpAirFlush", CStr(nudBumpAirFlush.Value), filename)
    iniFile.WriteValueToIniFile("Bump", "BumpGas", CStr(nudBumpGas.Value), filename)
    iniFile.WriteValueToIniFile("Bump", "BumpAirPurge", CStr(nudBumpAirPurge.Value), filename)
    iniFile.WriteValueToIniFile("Bump", "Tolerance", CStr(nudTolerance.Value), filename)
    ' CStr of a Boolean gives "True" or "False", which the reader's Checked assignments convert
    ' back.
    iniFile.WriteValueToIniFile("Bump", "Bump2cal", CStr(chkBump2cal.Checked), filename)
    iniFile.WriteValueToIniFile("Bump", "FastBump", CStr(chkFastBump.Checked), filename)
    iniFile.WriteValueToIniFile("Bump", "Bump2AlarmCheck", CStr(chkBump2AlarmCheck.Checked), filename)
    iniFile.WriteValueToIniFile("Bump", "AutoBumpPastDue", CStr(chkAutoBumpPast.Checked), filename)
    iniFile.WriteValueToIniFile("Bump", "AutoBump", CStr(chkAutoBump.Checked), filename)

    '-- Cal --
    iniFile.WriteValueToIniFile("Calibration", "CalAirFlush", CStr(nudCalAirFlush.Value), filename)
    iniFile.WriteValueToIniFile("Calibration", "CalGas", CStr(nudCalGas.Value), filename)
    iniFile.WriteValueToIniFile("Calibration", "CalAirPurge", CStr(nudCalAirPurge.Value), filename)
    iniFile.WriteValueToIniFile("Calibration", "Cal2AlarmCheck", CStr(chkCal2AlarmCheck.Checked), filename)
    iniFile.WriteValueToIniFile("Calibration", "ManulaCal", CStr(chkManualCal.Checked), filename)
    iniFile.WriteValueToIniFile("Calibration", "AutoCalPastDue", CStr(chkAutoCalPast.Checked), filename)
    iniFile.WriteValueToIniFile("Calibration", "AutoCalibration", CStr(chkAutoCalibration.Checked), filename)

    '-- Download --
    iniFile.WriteValueToIniFile("Download", "AutoDownload", CStr(cmbAutoDownload.SelectedIndex), filename)
    iniFile.WriteValueToIniFile("Download", "DownLoadInterval", CStr(nudDownLoadInterval.Value), filename)
    ' Only rdoON is saved, because the reader derives rdoOff from its negation.
    iniFile.WriteValueToIniFile("Download", "ManualDownload", CStr(rdoON.Checked), filename)

    '-- PowerSaving --
    iniFile.WriteValueToIniFile("PowerSaving", "Poff", CStr(nudPoff.Value), filename)
    iniFile.WriteValueToIniFile("PowerSaving", "PoffPASS", CStr(nudPoffPASS.Value), filename)

    '-- Notice --
    iniFile.WriteValueToIniFile("Notice", "BumpIcon", CStr(chkIW1.Checked), filename)
    iniFile.WriteValueToIniFile("Notice", "BumpRemainingDays", CStr(nudIW1.Value), filename)
    iniFile.WriteValueToIniFile("Notice", "CalIcon", CStr(chkIW2.Checked), filename)
    iniFile.WriteValueToIniFile("Notice", "CalRemainingDays", CStr(nudIW2.Value), filename)
    iniFile.WriteValueToIniFile("Notice", "CylinderIcon", CStr(chkIW3.Checked), filename)
    iniFile.WriteValueToIniFile("Notice", "CylinderRemainingDays", CStr(nudIW3.Value), filename)

    '-- etc --
    iniFile.WriteValueToIniFile("etc", "PasswordON", CStr(chkPassword.Checked), filename)
    ' The password is encrypted with the key string that SDMfileRead uses for decryption.
    ret = EncryptString(txtPassword.Text, "l:y:egt2@")
    iniFile.WriteValueToIniFile("etc", "Password", ret, filename)

    '-- Network --
    iniFile.WriteValueToIniFile("Network", "DHCP", CStr(chkDHCP.Checked), filename)
    iniFile.WriteValueToIniFile("Network", "IP", txtIP.Text, filename)
    iniFile.WriteValueToIniFile("Network", "Subnet", txtSubnet.Text, filename)
    iniFile.WriteValueToIniFile("Network", "DGateway", txtDGateway.Text, filename)

    '-- Contrast --
    iniFile.WriteValueToIniFile("Language", "Type", CStr(cmbLanguage.SelectedIndex), filename)
    iniFile.WriteValueToIniFile("etc", "Contrast", CStr(nudUL.Value), filename)
    iniFile.WriteValueToIniFile("etc", "DateType", CStr(cmbDateFormat.SelectedIndex), filename)

    '-- Mail --
    iniFile.WriteValueToIniFile("Mail", "Enabled", CStr(m_mailWrite.SendMail), filename)
    iniFile.WriteValueToIniFile("Mail", "ServerIP", m_mailWrite.ServerIP, filename)
    iniFile.WriteValueToIniFile("Mail", "TimeZone", m_mailWrite.TimeZone, filename)
    iniFile.WriteValueToIniFile("Mail", "SendFrom", m_FromToWrite.SendFrom, filename)
    iniFile.WriteValueToIniFile("Mail", "SendTo", m_FromToWrite.SendTo, filename)

    '-- NetTime --
    iniFile.WriteValueToIniFile("NetTime", "Enabled", CStr(m_NetTimeWrite.Enabled), filename)
    iniFile.WriteValueToIniFile("NetTime", "ServerIP", m_NetTimeWrite.ServerIP, filename)
    iniFile.WriteValueToIniFile("NetTime", "TimeZone", m_NetTimeWrite.TimeZone, filename)
    ' Hour and minute are padded to two digits: hour 7, min 5 is written as "07:05", which fits
    ' the Mid$ positions in SDMfileRead.
    iniFile.WriteValueToIniFile("NetTime", "ExecTime", CStr(m_NetTimeWrite.hour).PadLeft(2, CChar("0")) _
                                    & ":" & CStr(m_NetTimeWrite.min).PadLeft(2, CChar("0")), filename)

    '-- Automatic --
    iniFile.WriteValueToIniFile("Automatic", "Execution", cmbAutomatic.Text, filename)
    ' Only hour and minute are kept from the picker; the date part is dropped.
    iniFile.WriteValueToIniFile("Automatic", "ExecTime", CStr(dtpExecTime.Value.Hour).PadLeft(2, CChar("0")) _
                                    & ":" & CStr(dtpExecTime.Value.Minute).PadLeft(2, CChar("0")), filename)

    ret = ""
    ' Flags run from Sunday to Saturday, seven in all, with no trailing comma. For example, Sunday
    ' and Saturday checked gives "1,0,0,0,0,0,1".
    ret = ret & CStr(IIf(chkSun.Checked, 1, 0)) & ","
    ret = ret & CStr(IIf(chkMon.Checked, 1, 0)) & ","
    ret = ret & CStr(IIf(chkTue.Checked, 1, 0)) & ","
    ret = ret & CStr(IIf(chkWed.Checked, 1, 0)) & ","
    ret = ret & CStr(IIf(chkThu.Checked, 1, 0)) & ","
    ret = ret & CStr(IIf(chkFri.Checked, 1, 0)) & ","
    ret = ret & CStr(IIf(chkSat.Checked, 1, 0))
    iniFile.WriteValueToIniFile("Automatic", "DayOfWeek", ret, filename)

    ' All 12 cylinders and all 6 gases per cylinder are always written. A blank name is stored as
    ' "---", so no written entry is empty and the reader's empty-entry stop never ends a file
    ' early.
    For i As Integer = 0 To 11
      With m_EditCylinder(i)
        ' Trim means a name of only spaces is also stored as "---".
        ret = CStr(IIf(Trim(.CylinderName) = "", "---", .CylinderName) & vbTab)
        ret = ret & (.PNo & vbTab)
        ret = ret & (.SNo & vbTab)
        ret = ret & (CStr(.YYYMMDD) & vbTab)
        ret = ret & (CStr(.valid) & vbTab)
        ret = ret & (CStr(.RealGas) & vbTab)
        ret = ret & (CStr(.AirFlush) & vbTab)
        ret = ret & (CStr(.AirPurge) & vbTab)
        ret = ret & (CStr(.BumpGasSuction) & vbTab)
        ret = ret & (CStr(.CalGasSuction) & vbTab)
        ret = ret & (CStr(.GasRetentionSuction) & vbTab)
        ret = ret & (CStr(.GasResidenceTime) & vbTab)
        ret = ret & (CStr(.SH) & vbTab)
        ret = ret & (.SHupperlimit & vbTab)
        ' The last field has no trailing tab, so splitting the record gives exactly the 15 fields
        ' the reader indexes.
        ret = ret & (.SHunderlimit)
        iniFile.WriteValueToIniFile("Cylinder", CStr(i + 1), ret, filename)
      End With
    Next

    For i As Integer = 0 To 11
      For j As Integer = 0 To 5
        With m_EditCylinderGas(i, j)
          ' Blank gas names become "---" here too, so no gas entry is written empty and every gas
          ' slot is read back.
          ret = CStr(IIf(Trim(.GasName) = "", "---", .GasName) & vbTab)
          ret = ret & (CStr(.concentration) & vbTab)
          ret = ret & (.unit & vbTab)
          ret = ret & (CStr(.allowance))
          iniFile.WriteValueToIniFile("CylinderGas" + CStr((i + 1)), CStr((j + 1)), ret, filename)
        End With
      Next
    Next

    '-- Inlet --
    iniFile.WriteValueToIniFile("Inlet", "GAS1", CStr(cmbICgas1.SelectedIndex), filename)
    iniFile.WriteValueToIniFile("Inlet", "GAS2", CStr(cmbICgas2.SelectedIndex), filename)
    iniFile.WriteValueToIniFile("Inlet", "GAS3", CStr(cmbICgas3.SelectedIndex), filename)
    iniFile.WriteValueToIniFile("Inlet", "base", CStr(cmbICbase.SelectedIndex), filename)

  End Sub

  '********************************************************************************
  '機能      :SDMファイル読込
  'パラメータ:sender As System.Object, e As System.EventArgs
  '戻り値    :なし
  Private Sub btnImportSDMFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportSDMFile.Click

    Dim msg As String

    ' Any exception from reading the file or rebuilding the grids ends in the Catch below, with
    ' the form left open.
    Try
      ' Using disposes the dialog even when Exit Sub leaves on Cancel.
      Using ofd As New OpenFileDialog

      ofd.FileName = ""
      ' CheckFileExists keeps the dialog open until an existing file is chosen, so SDMfileRead
      ' always gets a real path.
      ofd.CheckFileExists = True
      ofd.Multiselect = False
      ofd.Filter = "SDM files (*.sdm)|*.sdm"
      ' Cancelling leaves the form untouched.
      If (ofd.ShowDialog = DialogResult.Cancel) Then Exit Sub

      SDMfileRead(ofd.FileName)

      ' Runs only after SDMfileRead returns, so it sees the cylinder, gas and inlet arrays just
      ' filled from the file.
      CylinderSetting()
      ' This depends on the CylinderSetting call just before it having rebuilt dgvCylinder's rows.
      InletSetting()

      ' Set only when the whole read succeeds. If an exception occurs partway, the flag stays
      ' unchanged even though some controls may already hold imported values.
      m_IsModify = True
      End Using
    Catch ex As Exception
      ' The full exception goes to the log, while the user sees only the generic Message000 text.
      ' Values already imported before the failure stay in the controls.
      g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
      msg = g_ClsAppMessage.GetMessage("Message000")
      MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
  End Sub

End Class
