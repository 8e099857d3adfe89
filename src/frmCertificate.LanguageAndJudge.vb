' Switches the certificate form between English, Brazilian Portuguese and Japanese, and saves the
' last choice when the form closes. When a language radio button is checked, the handler resizes
' the upper and lower panels to show or clip the alarm and validity rows. It also swaps decimal
' separators and pass/fail words in the result boxes, reloads every caption through
' g_ClsAppMessage, and reformats the calibration and issue dates under the chosen culture. The
' form keeps m_fromType as the language of the pass/fail words now on screen, so judgeChange can
' translate them from that language on each switch. The thread cultures hold the chosen language
' during the handler and are reset to curCul before it returns.
Partial Public Class frmCertificate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Calibration date printed on the certificate; it is only formatted into txtCalibratedDate_val
    ''' when a language radio button becomes checked, so setting it later does not refresh the text
    ''' on its own.
    ''' </summary>
    Public Property CalDate() As DateTime
        Get
            Return m_CalDate
        End Get
        Set(ByVal value As DateTime)
            m_CalDate = value
        End Set
    End Property
    ''' <summary>
    ''' Shared by all three language radio buttons, and sender.Checked is late bound; each switch
    ''' raises CheckedChanged twice (one button turning off, one turning on), so the unchecked call
    ''' exits at once and only the newly checked button does the work.
    ''' </summary>
    Private Sub rdoEng_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoEng.CheckedChanged, rdoJapn.CheckedChanged, rdoBZR.CheckedChanged
        If sender.Checked = False Then
            Return
        End If

        Dim pnlTopHei As System.Drawing.Size
        Dim pnlBottomHei As System.Drawing.Size
        Dim gasHei As System.Drawing.Size


        Dim locY1 As Integer
        Dim locY2 As Integer
        Dim locY3 As Integer

        Dim locY4 As Integer
        Dim locY5 As Integer
        Dim locY6 As Integer

        pnlTopHei = Me.pnlUpper.Size
        pnlBottomHei = Me.pnlLower.Size
        gasHei = Me.lblGasDetectorData.Size

        ' locY1 and locY2 are the bottom edges of txtUser and txtAlarm in their container's
        ' coordinates; locY3 and locY4 are the same edges measured from the top of txtSerial, e.g.
        ' txtSerial at Y=10 and txtUser at Y=50 with height 20 gives locY3 = 50 - 10 + 20 = 60.
        locY1 = Me.txtUser.Location.Y + Me.txtUser.Height
        locY2 = Me.txtAlarm.Location.Y + Me.txtAlarm.Height

        locY3 = Me.txtUser.Location.Y - Me.txtSerial.Location.Y + Me.txtUser.Height
        locY4 = Me.txtAlarm.Location.Y - Me.txtSerial.Location.Y + Me.txtAlarm.Height

        ' Bottom edges of lblNextCal and lblValid; the lower panel is cut at one of these to hide
        ' or show the validity row.
        locY5 = Me.lblNextCal.Location.Y + Me.lblNextCal.Height
        locY6 = Me.lblValid.Location.Y + Me.lblValid.Height


        ' English and Japanese cut the gas-detector label and the upper panel at txtUser and the
        ' lower panel at lblNextCal, so anything below those edges is clipped; they also hide
        ' btnCylinder and turn decimal commas into points, e.g. "12,5" becomes "12.5".
        If rdoEng.Checked = True Then
            System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en-US")
            gasHei.Height = locY3
            Me.lblGasDetectorData.Size = gasHei

            pnlTopHei.Height = locY1
            Me.pnlUpper.Size = pnlTopHei

            pnlBottomHei.Height = locY5
            Me.pnlLower.Size = pnlBottomHei

            btnCylinder.Visible = False

            Call pointChange(",", ".")

        ElseIf rdoBZR.Checked = True Then
            System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("pt-BR")

            gasHei.Height = locY4
            Me.lblGasDetectorData.Size = gasHei

            pnlTopHei.Height = locY2
            Me.pnlUpper.Size = pnlTopHei

            pnlBottomHei.Height = locY6
            Me.pnlLower.Size = pnlBottomHei

            btnCylinder.Visible = True
            Call pointChange(".", ",")
        ElseIf rdoJapn.Checked = True Then
            System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("ja-JP")
            gasHei.Height = locY3
            Me.lblGasDetectorData.Size = gasHei

            pnlTopHei.Height = locY1
            Me.pnlUpper.Size = pnlTopHei

            pnlBottomHei.Height = locY5
            Me.pnlLower.Size = pnlBottomHei

            btnCylinder.Visible = False
            Call pointChange(",", ".")
        End If
        ' Runs after the culture switch and before the captions are reloaded, so the pass/fail
        ' words follow the same radio button as the rest of the form.
        Call judgeChange(m_fromType)
        ' Every GetMessage call from here to the final reset runs while CurrentUICulture holds the
        ' selected culture.
        Me.Text = g_ClsAppMessage.GetMessage("Certificate01")
        Me.lblCalibratedDate.Text = g_ClsAppMessage.GetMessage("Certificate02")
        Me.lblCertificateNumber.Text = g_ClsAppMessage.GetMessage("Certificate03")
        Me.lblCustomerNAME.Text = g_ClsAppMessage.GetMessage("Certificate04")
        Me.lblAddress.Text = g_ClsAppMessage.GetMessage("Certificate05")
        Me.lblGasDetectorData.Text = g_ClsAppMessage.GetMessage("Certificate06")
        Me.txtSerial.Text = g_ClsAppMessage.GetMessage("Certificate07")
        Me.txtManufacturer.Text = g_ClsAppMessage.GetMessage("Certificate08")
        Me.txtModel.Text = g_ClsAppMessage.GetMessage("Certificate09")
        Me.txtStation.Text = g_ClsAppMessage.GetMessage("Certificate10")
        Me.txtUser.Text = g_ClsAppMessage.GetMessage("Certificate11")
        Me.txtGASalarm.Text = g_ClsAppMessage.GetMessage("Certificate18")
        ' The two leading line breaks push the alarm caption down inside txtAlarm.
        Me.txtAlarm.Text = vbCrLf & vbCrLf & g_ClsAppMessage.GetMessage("Certificate12")

        ' A Static local keeps one font for this form instance, created on the first language
        ' switch and reused on every later one instead of allocating a new Font each time.
        Static smallFont As System.Drawing.Font = New Font(SystemInformation.MenuFont.Name, 8, FontStyle.Regular)
        txt1st.Font = smallFont
        txt2nd.Font = smallFont
        txt3rd.Font = smallFont


        Me.txt1st.Text = g_ClsAppMessage.GetMessage("Certificate13")
        Me.txt2nd.Text = g_ClsAppMessage.GetMessage("Certificate14")
        Me.txt3rd.Text = g_ClsAppMessage.GetMessage("Certificate15")
        Me.lblOverallResult.Text = g_ClsAppMessage.GetMessage("Certificate16")
        Me.lblZero.Text = g_ClsAppMessage.GetMessage("Certificate17")
        Me.txtGASzero.Text = g_ClsAppMessage.GetMessage("Certificate18")
        Me.txtzero_apply.Text = g_ClsAppMessage.GetMessage("Certificate21")
        Me.txtzero_before.Text = g_ClsAppMessage.GetMessage("Certificate22")
        Me.txtzero_after.Text = g_ClsAppMessage.GetMessage("Certificate23")
        Me.txtzero_result.Text = g_ClsAppMessage.GetMessage("Certificate24")
        Me.lblResult.Text = g_ClsAppMessage.GetMessage("Certificate25")
        Me.txtGas.Text = g_ClsAppMessage.GetMessage("Certificate18")
        Me.txtRange.Text = g_ClsAppMessage.GetMessage("Certificate26")
        Me.txtCons.Text = g_ClsAppMessage.GetMessage("Certificate21")
        Me.txtBefore.Text = g_ClsAppMessage.GetMessage("Certificate22")
        Me.txtAfter.Text = g_ClsAppMessage.GetMessage("Certificate23")
        Me.txtspan_result.Text = g_ClsAppMessage.GetMessage("Certificate24")
        Me.lblLump.Text = g_ClsAppMessage.GetMessage("Certificate32")
        Me.lblbuzzer.Text = g_ClsAppMessage.GetMessage("Certificate33")
        Me.lblENV.Text = g_ClsAppMessage.GetMessage("Certificate34")
        Me.lblObserv.Text = g_ClsAppMessage.GetMessage("Certificate35")
        Me.lblReplaceParts.Text = g_ClsAppMessage.GetMessage("Certificate36")


        Me.lblNextCal.Text = g_ClsAppMessage.GetMessage("Certificate37")

        Me.lblcylinderPartNo.Text = g_ClsAppMessage.GetMessage("Certificate43")
        Me.lblValid.Text = g_ClsAppMessage.GetMessage("Certificate44")

        ' The checkbox caption joins two messages on separate lines, and txtConfirm repeats the
        ' second of them.
        Me.chkConfirm.Text = g_ClsAppMessage.GetMessage("Certificate38") & vbCrLf & g_ClsAppMessage.GetMessage("Certificate45")
        Me.txtConfirm.Text = g_ClsAppMessage.GetMessage("Certificate45")
        Me.lblissue.Text = g_ClsAppMessage.GetMessage("Certificate39")

        'Use the selected culture for date format
        System.Threading.Thread.CurrentThread.CurrentCulture = System.Threading.Thread.CurrentThread.CurrentUICulture
        ' MMMM takes the month name from CurrentCulture, so each pattern gives day, full month
        ' name and four-digit year in the chosen language; Portuguese adds the literal "de" twice
        ' and Japanese puts the literals 年, 月 and 日 after year, month and day. The issue date is
        ' always taken from Now.
        If rdoEng.Checked = True Then
            Me.txtCalibratedDate_val.Text = Format(Me.CalDate, "d MMMM yyyy")
            Me.txtissue_val.Text = Format(Now, "d MMMM yyyy")
        ElseIf rdoBZR.Checked = True Then
            Me.txtCalibratedDate_val.Text = Format(Me.CalDate, "d ""de"" MMMM ""de"" yyyy")
            Me.txtissue_val.Text = Format(Now, "d ""de"" MMMM ""de"" yyyy")
        ElseIf rdoJapn.Checked = True Then
            Me.txtCalibratedDate_val.Text = Format(Me.CalDate, "yyyy""年""M""月""d""日""")
            Me.txtissue_val.Text = Format(Now, "yyyy""年""M""月""d""日""")
        End If

        'Return to current UI culture setting
        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo(curCul)
        ' These three captions are fetched after CurrentCulture has been reset but while
        ' CurrentUICulture still holds the selected culture.
        Me.lblcompanyNAME.Text = g_ClsAppMessage.GetMessage("Certificate40")
        Me.lblExcuter.Text = g_ClsAppMessage.GetMessage("Certificate41")
        Me.lblSignature.Text = g_ClsAppMessage.GetMessage("Certificate42")

        'Return to current UI culture setting
        System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(curCul)
    End Sub
    ''' <summary>
    ''' Fills passStr and failStr with the pass and fail words for a language code: 0 is upper-case
    ''' English, 1 English, 2 Portuguese and 3 Japanese. Any other value leaves both arguments as
    ''' the caller passed them. The trailing space on "Pass " and "合格 " is part of the text that
    ''' judgeChange searches for and writes.
    ''' </summary>
    Private Sub typeStr(ByVal Type As Integer, ByRef passStr As String, ByRef failStr As String)
        Select Case Type
            Case 0
                passStr = "PASS"
                failStr = "FAIL"
            Case 1
                passStr = "Pass "
                failStr = "Fail"
            Case 2
                passStr = "Passou"
                failStr = "Falhou"
            Case 3
                passStr = "合格 "
                failStr = "不合格"
        End Select
    End Sub
    ''' <summary>
    ''' Rewrites pass/fail words in the overall, zero, span, lump and buzzer result boxes from
    ''' language fromType to the checked language, then records that language in m_fromType so the
    ''' next call starts from it. In every box the pass word is replaced before the fail word.
    ''' Because "不合格" contains "合格", the trailing space in "合格 " keeps a fail word with no space
    ''' after it from being caught by the pass replacement. With fromType 2 and Japanese checked,
    ''' "Passou" becomes "合格 " and "Falhou" becomes "不合格".
    ''' </summary>
    Friend Sub judgeChange(ByVal fromType As Integer)
        Dim befF As String = ""
        Dim befT As String = ""
        Dim aftF As String = ""
        Dim aftT As String = ""
        Dim toType As Integer
        ' Any state other than the English or Portuguese button counts as Japanese (3); type 0 can
        ' only be a source, never a target.
        If rdoEng.Checked Then
            toType = 1
        ElseIf rdoBZR.Checked Then
            toType = 2
        Else
            toType = 3
        End If

        ' befF and befT receive the old pass and fail words, and aftF and aftT the new ones; if
        ' fromType is outside 0 to 3 the old words stay empty, and Replace with an empty search
        ' string returns each text unchanged.
        Call typeStr(fromType, befF, befT)
        Call typeStr(toType, aftF, aftT)
        m_fromType = toType

        ' Replace compares case-sensitively by default, so the type 0 words "PASS" and "FAIL" are
        ' not matched by the English "Pass " or "Fail", nor the reverse.
        Me.txtOverallResult_val.Text = Replace(Me.txtOverallResult_val.Text, befF, aftF)
        Me.txtOverallResult_val.Text = Replace(Me.txtOverallResult_val.Text, befT, aftT)


        Me.txtGas1Zero_result.Text = Replace(Me.txtGas1Zero_result.Text, befF, aftF)
        Me.txtGas1Zero_result.Text = Replace(Me.txtGas1Zero_result.Text, befT, aftT)
        Me.txtGas2Zero_result.Text = Replace(Me.txtGas2Zero_result.Text, befF, aftF)
        Me.txtGas2Zero_result.Text = Replace(Me.txtGas2Zero_result.Text, befT, aftT)
        Me.txtGas3Zero_result.Text = Replace(Me.txtGas3Zero_result.Text, befF, aftF)
        Me.txtGas3Zero_result.Text = Replace(Me.txtGas3Zero_result.Text, befT, aftT)
        Me.txtGas4Zero_result.Text = Replace(Me.txtGas4Zero_result.Text, befF, aftF)
        Me.txtGas4Zero_result.Text = Replace(Me.txtGas4Zero_result.Text, befT, aftT)

        Me.txtGas1span_result.Text = Replace(Me.txtGas1span_result.Text, befF, aftF)
        Me.txtGas1span_result.Text = Replace(Me.txtGas1span_result.Text, befT, aftT)
        Me.txtGas2span_result.Text = Replace(Me.txtGas2span_result.Text, befF, aftF)
        Me.txtGas2span_result.Text = Replace(Me.txtGas2span_result.Text, befT, aftT)
        Me.txtGas3span_result.Text = Replace(Me.txtGas3span_result.Text, befF, aftF)
        Me.txtGas3span_result.Text = Replace(Me.txtGas3span_result.Text, befT, aftT)
        Me.txtGas4span_result.Text = Replace(Me.txtGas4span_result.Text, befF, aftF)
        Me.txtGas4span_result.Text = Replace(Me.txtGas4span_result.Text, befT, aftT)

        Me.txtLump_val.Text = Replace(Me.txtLump_val.Text, befF, aftF)
        Me.txtLump_val.Text = Replace(Me.txtLump_val.Text, befT, aftT)
        Me.txtbuzzer_val.Text = Replace(Me.txtbuzzer_val.Text, befF, aftF)
        Me.txtbuzzer_val.Text = Replace(Me.txtbuzzer_val.Text, befT, aftT)
    End Sub
    ''' <summary>
    ''' Swaps one decimal-separator string for another in every measured-value box: readings, zero
    ''' and span values, ranges, concentrations and the environment text. Every occurrence of
    ''' fromData in these boxes is replaced, wherever it appears in the text.
    ''' </summary>
    Private Sub pointChange(ByVal fromData As String, ByVal toData As String)

        Me.txtGas1_1st.Text = Replace(Me.txtGas1_1st.Text, fromData, toData)
        Me.txtGas2_1st.Text = Replace(Me.txtGas2_1st.Text, fromData, toData)
        Me.txtGas3_1st.Text = Replace(Me.txtGas3_1st.Text, fromData, toData)
        Me.txtGas4_1st.Text = Replace(Me.txtGas4_1st.Text, fromData, toData)
        Me.txtGas1_2nd.Text = Replace(Me.txtGas1_2nd.Text, fromData, toData)
        Me.txtGas2_2nd.Text = Replace(Me.txtGas2_2nd.Text, fromData, toData)
        Me.txtGas3_2nd.Text = Replace(Me.txtGas3_2nd.Text, fromData, toData)
        Me.txtGas4_2nd.Text = Replace(Me.txtGas4_2nd.Text, fromData, toData)
        Me.txtGas1_3rd.Text = Replace(Me.txtGas1_3rd.Text, fromData, toData)
        Me.txtGas2_3rd.Text = Replace(Me.txtGas2_3rd.Text, fromData, toData)
        Me.txtGas3_3rd.Text = Replace(Me.txtGas3_3rd.Text, fromData, toData)
        Me.txtGas4_3rd.Text = Replace(Me.txtGas4_3rd.Text, fromData, toData)
        Me.txtGas1Zero_apply.Text = Replace(Me.txtGas1Zero_apply.Text, fromData, toData)
        Me.txtGas2Zero_apply.Text = Replace(Me.txtGas2Zero_apply.Text, fromData, toData)
        Me.txtGas3Zero_apply.Text = Replace(Me.txtGas3Zero_apply.Text, fromData, toData)
        Me.txtGas4Zero_apply.Text = Replace(Me.txtGas4Zero_apply.Text, fromData, toData)

        Me.txtGas1Zero_before.Text = Replace(Me.txtGas1Zero_before.Text, fromData, toData)
        Me.txtGas2Zero_before.Text = Replace(Me.txtGas2Zero_before.Text, fromData, toData)
        Me.txtGas3Zero_before.Text = Replace(Me.txtGas3Zero_before.Text, fromData, toData)
        Me.txtGas4Zero_before.Text = Replace(Me.txtGas4Zero_before.Text, fromData, toData)

        Me.txtGas1Zero_after.Text = Replace(Me.txtGas1Zero_after.Text, fromData, toData)
        Me.txtGas2Zero_after.Text = Replace(Me.txtGas2Zero_after.Text, fromData, toData)
        Me.txtGas3Zero_after.Text = Replace(Me.txtGas3Zero_after.Text, fromData, toData)
        Me.txtGas4Zero_after.Text = Replace(Me.txtGas4Zero_after.Text, fromData, toData)

        Me.txtGas1Range.Text = Replace(Me.txtGas1Range.Text, fromData, toData)
        Me.txtGas2Range.Text = Replace(Me.txtGas2Range.Text, fromData, toData)
        Me.txtGas3Range.Text = Replace(Me.txtGas3Range.Text, fromData, toData)
        Me.txtGas4Range.Text = Replace(Me.txtGas4Range.Text, fromData, toData)
        Me.txtGas1Cons.Text = Replace(Me.txtGas1Cons.Text, fromData, toData)
        Me.txtGas2Cons.Text = Replace(Me.txtGas2Cons.Text, fromData, toData)
        Me.txtGas3Cons.Text = Replace(Me.txtGas3Cons.Text, fromData, toData)
        Me.txtGas4Cons.Text = Replace(Me.txtGas4Cons.Text, fromData, toData)

        Me.txtGas1Before.Text = Replace(Me.txtGas1Before.Text, fromData, toData)
        Me.txtGas2Before.Text = Replace(Me.txtGas2Before.Text, fromData, toData)
        Me.txtGas3Before.Text = Replace(Me.txtGas3Before.Text, fromData, toData)
        Me.txtGas4Before.Text = Replace(Me.txtGas4Before.Text, fromData, toData)

        Me.txtGas1After.Text = Replace(Me.txtGas1After.Text, fromData, toData)
        Me.txtGas2After.Text = Replace(Me.txtGas2After.Text, fromData, toData)
        Me.txtGas3After.Text = Replace(Me.txtGas3After.Text, fromData, toData)
        Me.txtGas4After.Text = Replace(Me.txtGas4After.Text, fromData, toData)
        Me.txtENV.Text = Replace(Me.txtENV.Text, fromData, toData)

    End Sub

    ''' <summary>
    ''' Applies one font to the header text boxes of the gas-detector, zero and span tables; txt1st,
    ''' txt2nd and txt3rd also receive smallFont in the language handler, so whichever of the two
    ''' runs last decides their font.
    ''' </summary>
    Private Sub fontall(ByVal fnt As Font)
        Me.txtSerial.Font = fnt
        Me.txtManufacturer.Font = fnt
        Me.txtModel.Font = fnt
        Me.txtStation.Font = fnt
        Me.txtUser.Font = fnt
        Me.txtGASalarm.Font = fnt
        Me.txtAlarm.Font = fnt
        Me.txt1st.Font = fnt
        Me.txt2nd.Font = fnt
        Me.txt3rd.Font = fnt
        Me.txtGASzero.Font = fnt
        Me.txtzero_apply.Font = fnt
        Me.txtzero_before.Font = fnt
        Me.txtzero_after.Font = fnt
        Me.txtzero_result.Font = fnt
        Me.txtGas.Font = fnt
        Me.txtRange.Font = fnt
        Me.txtCons.Font = fnt
        Me.txtBefore.Font = fnt
        Me.txtAfter.Font = fnt
        Me.txtspan_result.Font = fnt
    End Sub

    ''' <summary>
    ''' On a form shown with ShowDialog, setting DialogResult closes it and returns Cancel to the
    ''' caller.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Closes a dialog-shown form and returns OK to the caller.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
    ''' <summary>
    ''' Stores the selected language as the same culture name the language handler passes to
    ''' CultureInfo; any state other than English or Portuguese is stored as Japanese.
    ''' </summary>
    Private Sub frmCertificate_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If rdoEng.Checked = True Then
            g_Setting.LastCertificateType = "en-US"

        ElseIf rdoBZR.Checked = True Then
            g_Setting.LastCertificateType = "pt-BR"
        Else
            g_Setting.LastCertificateType = "ja-JP"

        End If

        'left align check
        If rdoLeft.Checked = True Then
            g_Setting.LastCertificateAlign = 0

        Else
            ' Any state with rdoLeft unchecked is saved as 2.
            g_Setting.LastCertificateAlign = 2
        End If

        ' Persists the language and alignment whenever the form closes, whichever button closed
        ' it.
        g_Setting.WriteSetting()


    End Sub
End Class
