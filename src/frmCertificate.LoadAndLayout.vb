' Prepares the certificate form when it loads and fills in cylinder details on request. The Load
' handler applies fonts and selects the language and alignment radio buttons from the saved
' settings. It then calls the model-layout routine directly, which decides how many gas sets are
' visible and how wide they are. Only after that does Load fit the form to the screen's working
' area, so the fixed widths set by the layout routine are the base for the scroll-bar allowance.
' The alignment handler is shared by both alignment buttons and rewrites the alignment of the
' listed boxes. The cylinder button opens a selection dialog and appends the part numbers and
' pt-BR-formatted dates of the chosen rows to two text boxes.
Imports System.Threading
Imports System.Globalization

Partial Public Class frmCertificate
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs before the form is first displayed. Checking radio buttons here raises their
    ''' CheckedChanged handlers, so the saved choices go through the same code a user's later click
    ''' does.
    ''' </summary>
    Private Sub frmCertificate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only these nine boxes get the system menu font. Every other box keeps the font set in
        ' the designer.
        txtCertificateNumber.Font = SystemInformation.MenuFont
        txtCustomerNAME.Font = SystemInformation.MenuFont
        txtAddress.Font = SystemInformation.MenuFont
        txtENV.Font = SystemInformation.MenuFont
        txtOBSERV.Font = SystemInformation.MenuFont
        txtReplaceParts.Font = SystemInformation.MenuFont
        txtNextCal.Font = SystemInformation.MenuFont
        txtcylinderPartNo.Font = SystemInformation.MenuFont
        txtValid.Font = SystemInformation.MenuFont

        ' en-US and any other saved value, which selects rdoJapn, call pointChange with the same
        ' arguments. Only pt-BR passes them swapped.
        ' The designer checks rdoBZR before the boxes are filled; cleared here, pt-BR too is switched to below.
        rdoBZR.Checked = False
        If g_Setting.LastCertificateType = "en-US" Then
            rdoEng.Checked = True
            pointChange(",", ".")
        ElseIf g_Setting.LastCertificateType = "pt-BR" Then
            rdoBZR.Checked = True
            pointChange(".", ",")
        Else
            rdoJapn.Checked = True
            pointChange(",", ".")
        End If

        ' An alignment value of 0 selects left, and any other value, including a negative one,
        ' selects center. Setting Checked raises rdoLeft_CheckedChanged only when the value
        ' actually changes. If the designer already checked that button, the boxes keep their
        ' designer alignment.
        If (g_Setting.LastCertificateAlign = 0) Then
            rdoLeft.Checked = True
        Else
            rdoCenter.Checked = True
        End If

        ' Called directly with Load's own arguments, so the gas sets are laid out for whatever
        ' text txtModel_val holds at this moment. It must run before the height check below,
        ' because it sets Me.Width, and that check may widen the form further.
        lblModel_val_TextChanged(sender, e)

        ' Scrolling stays off while the form is resized and is turned back on only once height,
        ' width and top are final.
        AutoScroll = False
        ' For example, if the form is 900 pixels high and the working area is 700, the height
        ' becomes 700. The width then grows by the vertical scroll bar width, so the scroll bar
        ' that AutoScroll adds does not cover the right-hand columns.
        If (Me.Height > Screen.GetWorkingArea(Me).Height) Then
            Me.Height = Screen.GetWorkingArea(Me).Height
            Me.Width = Me.Width + SystemInformation.VerticalScrollBarWidth
        End If
        ' Only the top edge is clamped, which keeps the title bar on screen. The left and bottom
        ' edges are not checked.
        If (Me.Top < Screen.GetWorkingArea(Me).Top) Then
            Me.Top = Screen.GetWorkingArea(Me).Top
        End If
        AutoScroll = True
        ' The border becomes sizable only after the automatic sizing, so the user can resize the
        ' form from then on.
        FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable

    End Sub

    ''' <summary>
    ''' Handles both alignment buttons. When the selection moves from one button to the other, the
    ''' event fires twice: once for the button losing its check and once for the button gaining it.
    ''' </summary>
    Private Sub rdoLeft_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoLeft.CheckedChanged, rdoCenter.CheckedChanged
        ' Sender is an Object read late-bound. Skipping the unchecked sender means the boxes are
        ' realigned once per switch. For example, clicking rdoCenter while rdoLeft is checked
        ' raises the event for rdoLeft (now False, skipped) and for rdoCenter (True, proceeds).
        If sender.Checked = False Then
            Exit Sub
        End If
        ' The branch reads rdoLeft rather than sender, so an event from either button lands in the
        ' correct branch. The center list below mirrors this list box for box, so a new field has
        ' to be added to both.
        If rdoLeft.Checked = True Then
            txtCalibratedDate_val.TextAlign = HorizontalAlignment.Left
            txtCertificateNumber.TextAlign = HorizontalAlignment.Left
            txtCustomerNAME.TextAlign = HorizontalAlignment.Left
            txtAddress.TextAlign = HorizontalAlignment.Left
            txtSerial_val.TextAlign = HorizontalAlignment.Left
            txtManufacturer_val.TextAlign = HorizontalAlignment.Left
            txtModel_val.TextAlign = HorizontalAlignment.Left
            txtStation_val.TextAlign = HorizontalAlignment.Left
            txtUser_val.TextAlign = HorizontalAlignment.Left
            txtGas1_1st.TextAlign = HorizontalAlignment.Left
            txtGas1_2nd.TextAlign = HorizontalAlignment.Left
            txtGas1_3rd.TextAlign = HorizontalAlignment.Left
            txtGas2_1st.TextAlign = HorizontalAlignment.Left
            txtGas2_2nd.TextAlign = HorizontalAlignment.Left
            txtGas2_3rd.TextAlign = HorizontalAlignment.Left
            txtGas3_1st.TextAlign = HorizontalAlignment.Left
            txtGas3_2nd.TextAlign = HorizontalAlignment.Left
            txtGas3_3rd.TextAlign = HorizontalAlignment.Left
            txtGas4_1st.TextAlign = HorizontalAlignment.Left
            txtGas4_2nd.TextAlign = HorizontalAlignment.Left
            txtGas4_3rd.TextAlign = HorizontalAlignment.Left
            txtOverallResult_val.TextAlign = HorizontalAlignment.Left

            ' Only the zero-check boxes of gas sets 1 to 4 are realigned. Gas sets 5 and 6, and
            ' the alarm, zero and set heading boxes, appear in neither list and keep their
            ' designer alignment.
            txtGas1Zero_apply.TextAlign = HorizontalAlignment.Left
            txtGas1Zero_before.TextAlign = HorizontalAlignment.Left
            txtGas1Zero_after.TextAlign = HorizontalAlignment.Left
            txtGas1Zero_result.TextAlign = HorizontalAlignment.Left

            txtGas2Zero_apply.TextAlign = HorizontalAlignment.Left
            txtGas2Zero_before.TextAlign = HorizontalAlignment.Left
            txtGas2Zero_after.TextAlign = HorizontalAlignment.Left
            txtGas2Zero_result.TextAlign = HorizontalAlignment.Left

            txtGas3Zero_apply.TextAlign = HorizontalAlignment.Left
            txtGas3Zero_before.TextAlign = HorizontalAlignment.Left
            txtGas3Zero_after.TextAlign = HorizontalAlignment.Left
            txtGas3Zero_result.TextAlign = HorizontalAlignment.Left

            txtGas4Zero_apply.TextAlign = HorizontalAlignment.Left
            txtGas4Zero_before.TextAlign = HorizontalAlignment.Left
            txtGas4Zero_after.TextAlign = HorizontalAlignment.Left
            txtGas4Zero_result.TextAlign = HorizontalAlignment.Left


            txtGas1Range.TextAlign = HorizontalAlignment.Left
            txtGas1Cons.TextAlign = HorizontalAlignment.Left
            txtGas1Before.TextAlign = HorizontalAlignment.Left
            txtGas1After.TextAlign = HorizontalAlignment.Left
            txtGas1span_result.TextAlign = HorizontalAlignment.Left

            txtGas2Range.TextAlign = HorizontalAlignment.Left
            txtGas2Cons.TextAlign = HorizontalAlignment.Left
            txtGas2Before.TextAlign = HorizontalAlignment.Left
            txtGas2After.TextAlign = HorizontalAlignment.Left
            txtGas2span_result.TextAlign = HorizontalAlignment.Left

            txtGas3Range.TextAlign = HorizontalAlignment.Left
            txtGas3Cons.TextAlign = HorizontalAlignment.Left
            txtGas3Before.TextAlign = HorizontalAlignment.Left
            txtGas3After.TextAlign = HorizontalAlignment.Left
            txtGas3span_result.TextAlign = HorizontalAlignment.Left

            txtGas4Range.TextAlign = HorizontalAlignment.Left
            txtGas4Cons.TextAlign = HorizontalAlignment.Left
            txtGas4Before.TextAlign = HorizontalAlignment.Left
            txtGas4After.TextAlign = HorizontalAlignment.Left
            txtGas4span_result.TextAlign = HorizontalAlignment.Left


            txtLump_val.TextAlign = HorizontalAlignment.Left
            txtbuzzer_val.TextAlign = HorizontalAlignment.Left
            txtENV.TextAlign = HorizontalAlignment.Left
            txtOBSERV.TextAlign = HorizontalAlignment.Left
            txtReplaceParts.TextAlign = HorizontalAlignment.Left
            txtNextCal.TextAlign = HorizontalAlignment.Left
            txtcylinderPartNo.TextAlign = HorizontalAlignment.Left
            txtValid.TextAlign = HorizontalAlignment.Left
            txtissue_val.TextAlign = HorizontalAlignment.Left
            txtcompanyNAME.TextAlign = HorizontalAlignment.Left
            txtExcuter.TextAlign = HorizontalAlignment.Left
            txtSignature.TextAlign = HorizontalAlignment.Left
        Else

            txtCalibratedDate_val.TextAlign = HorizontalAlignment.Center
            txtCertificateNumber.TextAlign = HorizontalAlignment.Center
            txtCustomerNAME.TextAlign = HorizontalAlignment.Center
            txtAddress.TextAlign = HorizontalAlignment.Center
            txtSerial_val.TextAlign = HorizontalAlignment.Center
            txtManufacturer_val.TextAlign = HorizontalAlignment.Center
            txtModel_val.TextAlign = HorizontalAlignment.Center
            txtStation_val.TextAlign = HorizontalAlignment.Center
            txtUser_val.TextAlign = HorizontalAlignment.Center
            txtGas1_1st.TextAlign = HorizontalAlignment.Center
            txtGas1_2nd.TextAlign = HorizontalAlignment.Center
            txtGas1_3rd.TextAlign = HorizontalAlignment.Center
            txtGas2_1st.TextAlign = HorizontalAlignment.Center
            txtGas2_2nd.TextAlign = HorizontalAlignment.Center
            txtGas2_3rd.TextAlign = HorizontalAlignment.Center
            txtGas3_1st.TextAlign = HorizontalAlignment.Center
            txtGas3_2nd.TextAlign = HorizontalAlignment.Center
            txtGas3_3rd.TextAlign = HorizontalAlignment.Center
            txtGas4_1st.TextAlign = HorizontalAlignment.Center
            txtGas4_2nd.TextAlign = HorizontalAlignment.Center
            txtGas4_3rd.TextAlign = HorizontalAlignment.Center
            txtOverallResult_val.TextAlign = HorizontalAlignment.Center

            txtGas1Zero_apply.TextAlign = HorizontalAlignment.Center
            txtGas1Zero_before.TextAlign = HorizontalAlignment.Center
            txtGas1Zero_after.TextAlign = HorizontalAlignment.Center
            txtGas1Zero_result.TextAlign = HorizontalAlignment.Center

            txtGas2Zero_apply.TextAlign = HorizontalAlignment.Center
            txtGas2Zero_before.TextAlign = HorizontalAlignment.Center
            txtGas2Zero_after.TextAlign = HorizontalAlignment.Center
            txtGas2Zero_result.TextAlign = HorizontalAlignment.Center

            txtGas3Zero_apply.TextAlign = HorizontalAlignment.Center
            txtGas3Zero_before.TextAlign = HorizontalAlignment.Center
            txtGas3Zero_after.TextAlign = HorizontalAlignment.Center
            txtGas3Zero_result.TextAlign = HorizontalAlignment.Center

            txtGas4Zero_apply.TextAlign = HorizontalAlignment.Center
            txtGas4Zero_before.TextAlign = HorizontalAlignment.Center
            txtGas4Zero_after.TextAlign = HorizontalAlignment.Center
            txtGas4Zero_result.TextAlign = HorizontalAlignment.Center


            txtGas1Range.TextAlign = HorizontalAlignment.Center
            txtGas1Cons.TextAlign = HorizontalAlignment.Center
            txtGas1Before.TextAlign = HorizontalAlignment.Center
            txtGas1After.TextAlign = HorizontalAlignment.Center
            txtGas1span_result.TextAlign = HorizontalAlignment.Center

            txtGas2Range.TextAlign = HorizontalAlignment.Center
            txtGas2Cons.TextAlign = HorizontalAlignment.Center
            txtGas2Before.TextAlign = HorizontalAlignment.Center
            txtGas2After.TextAlign = HorizontalAlignment.Center
            txtGas2span_result.TextAlign = HorizontalAlignment.Center

            txtGas3Range.TextAlign = HorizontalAlignment.Center
            txtGas3Cons.TextAlign = HorizontalAlignment.Center
            txtGas3Before.TextAlign = HorizontalAlignment.Center
            txtGas3After.TextAlign = HorizontalAlignment.Center
            txtGas3span_result.TextAlign = HorizontalAlignment.Center

            txtGas4Range.TextAlign = HorizontalAlignment.Center
            txtGas4Cons.TextAlign = HorizontalAlignment.Center
            txtGas4Before.TextAlign = HorizontalAlignment.Center
            txtGas4After.TextAlign = HorizontalAlignment.Center
            txtGas4span_result.TextAlign = HorizontalAlignment.Center

            txtLump_val.TextAlign = HorizontalAlignment.Center
            txtbuzzer_val.TextAlign = HorizontalAlignment.Center
            txtENV.TextAlign = HorizontalAlignment.Center
            txtOBSERV.TextAlign = HorizontalAlignment.Center
            txtReplaceParts.TextAlign = HorizontalAlignment.Center
            txtNextCal.TextAlign = HorizontalAlignment.Center
            txtcylinderPartNo.TextAlign = HorizontalAlignment.Center
            txtValid.TextAlign = HorizontalAlignment.Center
            txtissue_val.TextAlign = HorizontalAlignment.Center
            txtcompanyNAME.TextAlign = HorizontalAlignment.Center
            txtExcuter.TextAlign = HorizontalAlignment.Center
            txtSignature.TextAlign = HorizontalAlignment.Center
        End If


    End Sub

    ''' <summary>
    ''' Picks how many gas sets to show from the model text. With one or two sets, it widens the
    ''' first (and second) set so they fill the space. It then fixes the form width and hides every
    ''' set above the chosen count.
    ''' </summary>
    Private Sub lblModel_val_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim isVisible As Boolean
        Dim MAX_ROWS As Integer

        ' isVisible stays False; it is only the value written to hidden boxes. Nothing in this
        ' method sets Visible to True, so a set hidden by one call stays hidden even if a later
        ' call picks a larger count.
        isVisible = False

        ' Exact model strings map to counts: GX-Force gives 4, GX-6100, 9000Series and EAGLE3 give
        ' 6, and GW-3(CX), CX-04 and CX-04BT give 2. Any other text, including empty, gives 1.
        ' Only the counts 1, 2, 4 and 6 can result.
        If (txtModel_val.Text = "GX-Force") Then
            MAX_ROWS = 4
        ElseIf (txtModel_val.Text = "GX-6100") Then
            MAX_ROWS = 6
        ElseIf (txtModel_val.Text = "9000Series") Then
            MAX_ROWS = 6
        ElseIf (txtModel_val.Text = "EAGLE3") Then
            MAX_ROWS = 6
        ElseIf (txtModel_val.Text = "GW-3(CX)") Then
            MAX_ROWS = 2
        ElseIf (txtModel_val.Text = "CX-04" Or txtModel_val.Text = "CX-04BT") Then
            MAX_ROWS = 2
        Else
            MAX_ROWS = 1
        End If

        ' txtNum is a Point assigned to Size properties: X becomes the width and Y the height. Y
        ' is fixed to txtGas1alarm's current height, so only widths change. The assignment depends
        ' on the narrowing Point-to-Size conversion being allowed implicitly.
        Dim txtNum As New Point
        Dim newLocation As New Point
        txtNum.Y = txtGas1alarm.Size.Height
        If MAX_ROWS = 1 Then

            ' With one set, every box of set 1 gets four times txtGas1alarm's current width, for
            ' example 60 becomes 240. The width is scaled from its current value, not the designer
            ' value, so a second call for the same model scales again (240 becomes 960).
            txtNum.X = txtGas1alarm.Size.Width * 4
            txtGas1alarm.Size = txtNum
            txtGas1_1st.Size = txtNum
            txtGas1_2nd.Size = txtNum
            txtGas1_3rd.Size = txtNum

            txtGas1Zero.Size = txtNum
            txtGas1Zero_apply.Size = txtNum
            txtGas1Zero_before.Size = txtNum
            txtGas1Zero_after.Size = txtNum
            txtGas1Zero_result.Size = txtNum

            txtGas1.Size = txtNum

            txtGas1Range.Size = txtNum
            txtGas1Cons.Size = txtNum
            txtGas1Before.Size = txtNum
            txtGas1After.Size = txtNum
            txtGas1span_result.Size = txtNum

            ' The form width is a fixed value: 750 for one, two or four sets and 826 for six. Load
            ' may add the scroll-bar width afterwards.
            Me.Width = 750
        ElseIf MAX_ROWS = 2 Then
            ' With two sets, each set gets double the width, and set 2 is moved so it starts where
            ' the widened set 1 ends.
            txtNum.X = txtGas1alarm.Size.Width * 2
            txtGas1alarm.Size = txtNum
            txtGas1_1st.Size = txtNum
            txtGas1_2nd.Size = txtNum
            txtGas1_3rd.Size = txtNum

            txtGas1Zero.Size = txtNum
            txtGas1Zero_apply.Size = txtNum
            txtGas1Zero_before.Size = txtNum
            txtGas1Zero_after.Size = txtNum
            txtGas1Zero_result.Size = txtNum

            txtGas1.Size = txtNum


            txtGas1Range.Size = txtNum
            txtGas1Cons.Size = txtNum
            txtGas1Before.Size = txtNum
            txtGas1After.Size = txtNum
            txtGas1span_result.Size = txtNum

            ' X is read after txtGas1alarm has been resized. For example, X 100 and width 60
            ' become width 120, so set 2 starts at X 220. Every set-2 box takes this X but keeps
            ' its own Y, so only the horizontal position changes.
            newLocation.X = txtGas1alarm.Location.X + txtGas1alarm.Size.Width
            newLocation.Y = txtGas2alarm.Location.Y
            txtGas2alarm.Location = newLocation

            newLocation.Y = txtGas2_1st.Location.Y
            txtGas2_1st.Location = newLocation
            newLocation.Y = txtGas2_2nd.Location.Y
            txtGas2_2nd.Location = newLocation
            newLocation.Y = txtGas2_3rd.Location.Y
            txtGas2_3rd.Location = newLocation

            newLocation.Y = txtGas2Zero.Location.Y
            txtGas2Zero.Location = newLocation
            newLocation.Y = txtGas2Zero_apply.Location.Y
            txtGas2Zero_apply.Location = newLocation
            newLocation.Y = txtGas2Zero_before.Location.Y
            txtGas2Zero_before.Location = newLocation
            newLocation.Y = txtGas2Zero_after.Location.Y
            txtGas2Zero_after.Location = newLocation
            newLocation.Y = txtGas2Zero_result.Location.Y
            txtGas2Zero_result.Location = newLocation


            newLocation.Y = txtGas2.Location.Y
            txtGas2.Location = newLocation

            newLocation.Y = txtGas2Range.Location.Y
            txtGas2Range.Location = newLocation
            newLocation.Y = txtGas2Cons.Location.Y
            txtGas2Cons.Location = newLocation
            newLocation.Y = txtGas2Before.Location.Y
            txtGas2Before.Location = newLocation
            newLocation.Y = txtGas2After.Location.Y
            txtGas2After.Location = newLocation
            newLocation.Y = txtGas2span_result.Location.Y
            txtGas2span_result.Location = newLocation

            ' Set 2 is resized only after it is moved. Its new size cannot affect its position,
            ' because that position depends only on txtGas1alarm.
            txtGas2alarm.Size = txtNum
            txtGas2_1st.Size = txtNum
            txtGas2_2nd.Size = txtNum
            txtGas2_3rd.Size = txtNum

            txtGas2Zero.Size = txtNum
            txtGas2Zero_apply.Size = txtNum
            txtGas2Zero_before.Size = txtNum
            txtGas2Zero_after.Size = txtNum
            txtGas2Zero_result.Size = txtNum

            txtGas2.Size = txtNum

            txtGas2Range.Size = txtNum
            txtGas2Cons.Size = txtNum
            txtGas2Before.Size = txtNum
            txtGas2After.Size = txtNum
            txtGas2span_result.Size = txtNum

            Me.Width = 750
        ElseIf MAX_ROWS = 4 Then
            Me.Width = 750
        ElseIf MAX_ROWS = 6 Then
            Me.Width = 826
        End If

        ' Each check hides one more set, 15 boxes each, as the count drops. A count of 1 hides
        ' sets 2 to 6, 2 hides sets 3 to 6, 4 hides sets 5 and 6, and 6 hides none. The thresholds
        ' at 3 and 5 only step between the counts that can occur.
        If MAX_ROWS < 2 Then
            txtGas2alarm.Visible = isVisible
            txtGas2_1st.Visible = isVisible
            txtGas2_2nd.Visible = isVisible
            txtGas2_3rd.Visible = isVisible

            txtGas2Zero.Visible = isVisible
            txtGas2Zero_apply.Visible = isVisible
            txtGas2Zero_before.Visible = isVisible
            txtGas2Zero_after.Visible = isVisible
            txtGas2Zero_result.Visible = isVisible

            txtGas2.Visible = isVisible

            txtGas2Range.Visible = isVisible
            txtGas2Cons.Visible = isVisible
            txtGas2Before.Visible = isVisible
            txtGas2After.Visible = isVisible
            txtGas2span_result.Visible = isVisible
        End If
        If MAX_ROWS < 3 Then
            txtGas3alarm.Visible = isVisible
            txtGas3_1st.Visible = isVisible
            txtGas3_2nd.Visible = isVisible
            txtGas3_3rd.Visible = isVisible

            txtGas3Zero.Visible = isVisible
            txtGas3Zero_apply.Visible = isVisible
            txtGas3Zero_before.Visible = isVisible
            txtGas3Zero_after.Visible = isVisible
            txtGas3Zero_result.Visible = isVisible

            txtGas3.Visible = isVisible

            txtGas3Range.Visible = isVisible
            txtGas3Cons.Visible = isVisible
            txtGas3Before.Visible = isVisible
            txtGas3After.Visible = isVisible
            txtGas3span_result.Visible = isVisible
        End If
        If MAX_ROWS < 4 Then
            txtGas4alarm.Visible = isVisible
            txtGas4_1st.Visible = isVisible
            txtGas4_2nd.Visible = isVisible
            txtGas4_3rd.Visible = isVisible

            txtGas4Zero.Visible = isVisible
            txtGas4Zero_apply.Visible = isVisible
            txtGas4Zero_before.Visible = isVisible
            txtGas4Zero_after.Visible = isVisible
            txtGas4Zero_result.Visible = isVisible

            txtGas4.Visible = isVisible

            txtGas4Range.Visible = isVisible
            txtGas4Cons.Visible = isVisible
            txtGas4Before.Visible = isVisible
            txtGas4After.Visible = isVisible
            txtGas4span_result.Visible = isVisible
        End If
        If MAX_ROWS < 5 Then
            txtGas5alarm.Visible = isVisible
            txtGas5_1st.Visible = isVisible
            txtGas5_2nd.Visible = isVisible
            txtGas5_3rd.Visible = isVisible

            txtGas5Zero.Visible = isVisible
            txtGas5Zero_apply.Visible = isVisible
            txtGas5Zero_before.Visible = isVisible
            txtGas5Zero_after.Visible = isVisible
            txtGas5Zero_result.Visible = isVisible

            txtGas5.Visible = isVisible

            txtGas5Range.Visible = isVisible
            txtGas5Cons.Visible = isVisible
            txtGas5Before.Visible = isVisible
            txtGas5After.Visible = isVisible
            txtGas5span_result.Visible = isVisible
        End If
        If MAX_ROWS < 6 Then
            txtGas6alarm.Visible = isVisible
            txtGas6_1st.Visible = isVisible
            txtGas6_2nd.Visible = isVisible
            txtGas6_3rd.Visible = isVisible

            txtGas6Zero.Visible = isVisible
            txtGas6Zero_apply.Visible = isVisible
            txtGas6Zero_before.Visible = isVisible
            txtGas6Zero_after.Visible = isVisible
            txtGas6Zero_result.Visible = isVisible

            txtGas6.Visible = isVisible

            txtGas6Range.Visible = isVisible
            txtGas6Cons.Visible = isVisible
            txtGas6Before.Visible = isVisible
            txtGas6After.Visible = isVisible
            txtGas6span_result.Visible = isVisible
        End If
    End Sub
    ''' <summary>
    ''' The Using block disposes the dialog on every exit, including the early exit on Cancel.
    ''' </summary>
    Private Sub btnCylinder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCylinder.Click
        Using Gascylinder As New frmCylinderGas
        Dim GasPartnumber As String
        Dim gasbestbefore As String
        Dim BestBeforeDate As Date
        Dim i As Integer
        ' Set before ShowDialog so the setting is already in effect when the dialog opens.
        Gascylinder.CtrlCylinder.ReadOnlySelect = True

        ' Only Cancel aborts. Any other DialogResult goes on to process the selected rows.
        If Gascylinder.ShowDialog = DialogResult.Cancel Then
            Exit Sub
        End If

        ' Each separator starts empty and becomes " , " once its box has text, and it stays set
        ' for the following rows. Entries are appended to what the boxes already hold. For
        ' example, a box holding A1 and selecting B2 and C3 ends up as "A1 , B2 , C3".
        GasPartnumber = ""
        gasbestbefore = ""

        ' A row whose third cell (index 2) is DBNull is skipped completely, so no date is added
        ' for it either. This keeps the two boxes in step, one entry each per row.
        For i = 0 To Gascylinder.CtrlCylinder.dgvCylinder.SelectedRows.Count - 1
            If (Gascylinder.CtrlCylinder.dgvCylinder.SelectedRows(i).Cells(2).Value Is DBNull.Value) Then
                Continue For
            End If
            If txtcylinderPartNo.Text <> "" Then GasPartnumber = " , "

            ' The & operator converts a non-string cell value to text before appending it.
            txtcylinderPartNo.Text = txtcylinderPartNo.Text & GasPartnumber & Gascylinder.CtrlCylinder.dgvCylinder.SelectedRows(i).Cells(2).Value

            ' This separator is decided by txtValid's own contents, independent of the part-number
            ' box.
            If txtValid.Text <> "" Then gasbestbefore = " , "
            ' The fifth cell (index 4) is turned into a Date by CDateFinland before it is
            ' formatted.
            BestBeforeDate = CDateFinland(Gascylinder.CtrlCylinder.dgvCylinder.SelectedRows(i).Cells(4).Value, False)
            ' Format takes month names from the thread's current culture, so switching to pt-BR
            ' gives the Portuguese month name. The quoted "de" parts are literals. The result is
            ' the day without a leading zero, then "de", the full month name, "de" and the
            ' four-digit year.
            Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
            txtValid.Text = txtValid.Text & gasbestbefore _
            & Format(BestBeforeDate, "d ""de"" MMMM ""de"" yyyy")
            ' Restores the culture named by curCul after every date, so later formatting on this
            ' thread no longer uses pt-BR.
            Thread.CurrentThread.CurrentCulture = New CultureInfo(curCul)
        Next i
        End Using

    End Sub

End Class
