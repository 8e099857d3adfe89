Partial Public Class frmSDMConfig

    Private m_fmWaiting As frmWaiting

    ''' <summary>
    ''' Fills the download, power-saving, password and notice pages from the cradle's cached values.
    ''' A value outside a control's range raises an error; Resume Next skips that line and the
    ''' control keeps its previous value.
    ''' </summary>
    Private Sub etcPageShow()
        On Error Resume Next
        Dim tbas As SDMBASE = g_Cradles.CradleByPort(m_port)

        '# Download
        cmbAutoDownload.SelectedIndex = tbas.AutoDownload
        nudDownLoadInterval.Value = tbas.DownloadCycle
        If tbas.ManualDownload Then
            rdoON.Checked = True
        Else
            rdoOff.Checked = True
        End If

        '# Power saving
        nudPoff.Value = tbas.AutoPowerOffTime
        nudPoffPASS.Value = tbas.PassPowerOffTime

        '# Password (on only when the flag is 1)
        chkPassword.Checked = IIf(tbas.PasswordOnOff = 1, True, False)
        txtPassword.Text = tbas.Password

        '# Notice days: bump, calibration, cylinder
        chkIW1.Checked = tbas.noticeDays.Bump.OnOff
        nudIW1.Value = tbas.noticeDays.Bump.RemainingDays
        chkIW2.Checked = tbas.noticeDays.Calibration.OnOff
        nudIW2.Value = tbas.noticeDays.Calibration.RemainingDays
        chkIW3.Checked = tbas.noticeDays.Cylinder.OnOff
        nudIW3.Value = tbas.noticeDays.Cylinder.RemainingDays
    End Sub

    ''' <summary>
    ''' Fills the automatic execution page: type, daily time and weekdays. AutoWeekly holds seven
    ''' flags from Sunday to Saturday, for example "1,0,0,0,0,0,1", the form UpdateSDM compares.
    ''' </summary>
    Private Sub AutomaticPageShow()
        On Error Resume Next
        Dim tbas As SDMBASE = g_Cradles.CradleByPort(m_port)

        cmbAutomatic.SelectedIndex = tbas.AutoType
        dtpExecTime.Value = Today.AddHours(tbas.AutoTime.Data1).AddMinutes(tbas.AutoTime.Data2)

        Dim sData() As String = Split(tbas.AutoWeekly, ",")
        chkSun.Checked = IIf(sData(0) = "1", True, False)
        chkMon.Checked = IIf(sData(1) = "1", True, False)
        chkTue.Checked = IIf(sData(2) = "1", True, False)
        chkWed.Checked = IIf(sData(3) = "1", True, False)
        chkThu.Checked = IIf(sData(4) = "1", True, False)
        chkFri.Checked = IIf(sData(5) = "1", True, False)
        chkSat.Checked = IIf(sData(6) = "1", True, False)
    End Sub

    '----------------------------------------------------------------------
    '書き込み
    '----------------------------------------------------------------------
    Private Sub btnUpdateSDM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdateSDM.Click
        Cursor.Current = Cursors.WaitCursor

        m_fmWaiting = New frmWaiting
        Me.AddOwnedForm(m_fmWaiting)
        m_fmWaiting.Show()

        ' UpdateSDM runs on the timer tick rather than here, so the waiting form is drawn before
        ' the station writes hold the UI thread.
        tmrSave.Enabled = True
    End Sub

    Private Sub tmrSave_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrSave.Tick
        ' Stopped first so the settings are written once per click.
        tmrSave.Enabled = False

        UpdateSDM()

        m_fmWaiting.Dispose()
        Cursor.Current = Cursors.Default

        ' The station now holds the edited values, so closing does not ask again.
        m_IsModify = False
        Me.Close()
    End Sub

    '----------------------------------------------------------------------
    '編集フラグ
    '----------------------------------------------------------------------
    Private Sub SettingModify_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles chkAutoBump.CheckedChanged, chkAutoBumpPast.CheckedChanged, chkAutoCalPast.CheckedChanged, _
        chkAutoCalibration.CheckedChanged, chkCA.CheckedChanged, chkFastBump.CheckedChanged, _
        rdoON.CheckedChanged, rdoOff.CheckedChanged, _
        nudIW1.ValueChanged, nudIW2.ValueChanged, nudIW3.ValueChanged, _
        txtDGateway.TextChanged, txtIP.TextChanged, txtPassword.TextChanged, txtSubnet.TextChanged
        If m_DoNotExec Then
            Exit Sub
        End If
        m_IsModify = True
    End Sub

    ''' <summary>
    ''' Validated also comes when the window closes (Mono validates every control then), so only a
    ''' contrast that differs from the station's is an edit.
    ''' </summary>
    Private Sub nudUL_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudUL.Validated
        If Not m_DoNotExec AndAlso nudUL.Value <> CType(g_Cradles.CradleByPort(m_port), SDMBASE).contrast Then m_IsModify = True
    End Sub

    Private Sub chkIW_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles chkIW1.CheckedChanged, chkIW2.CheckedChanged, chkIW3.CheckedChanged
        ' Each notice's days are edited only while its notice is on.
        nudIW1.Enabled = chkIW1.Checked
        nudIW2.Enabled = chkIW2.Checked
        nudIW3.Enabled = chkIW3.Checked

        If m_DoNotExec Then
            Exit Sub
        End If
        m_IsModify = True
    End Sub

    Private Sub chkPassword_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPassword.CheckedChanged
        ' The station's password is edited only while the password is on.
        txtPassword.Enabled = chkPassword.Checked

        If m_DoNotExec Then
            Exit Sub
        End If
        m_IsModify = True
    End Sub

End Class
