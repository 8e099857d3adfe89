Imports DockingE2.General

''' <summary>
''' Header of the history browser's detail view (frmLog) and of the trend window (frmTrend):
''' serial number, station and user, date, sample count and interval or operator, the per-sensor
''' list or the memo, and for printable records the Print and Certificate buttons. frmLog fills
''' the controls and the properties below for the record shown.
''' </summary>
Public Class LogHeader

    ''' <summary>Warning and alarm texts of the seven sensor slots of the record shown.</summary>
    Public Warning(6) As String
    Public Alarm(6) As String

    Private m_LogType As Integer
    Private m_AlarmJudge As String
    Private m_BuzzerJudge As String
    Private m_GeneralJudge As String
    Private m_CalDate As Date
    Private m_CalDatePC As Date
    Private m_Model As String
    Private m_RELNO As Integer
    Private m_SEQNO As Integer
    Private m_SdmUsb As Integer
    Private m_Temperature As String
    Private m_Humidity As String

    ''' <summary>
    ''' The kind of printable record: 0 calibration, 1 bump test, 2 alarm trend, 3 snapshot, 4 leak
    ''' snapshot (as frmLog sets it).
    ''' </summary>
    Public Property LogType() As Integer
        Get
            Return m_LogType
        End Get
        Set(ByVal value As Integer)
            m_LogType = value
        End Set
    End Property

    Public Property AlarmJudge() As String
        Get
            Return m_AlarmJudge
        End Get
        Set(ByVal value As String)
            m_AlarmJudge = value
        End Set
    End Property

    Public Property BuzzerJudge() As String
        Get
            Return m_BuzzerJudge
        End Get
        Set(ByVal value As String)
            m_BuzzerJudge = value
        End Set
    End Property

    Public Property GeneralJudge() As String
        Get
            Return m_GeneralJudge
        End Get
        Set(ByVal value As String)
            m_GeneralJudge = value
        End Set
    End Property

    ''' <summary>Date of the calibration shown (the detector's clock).</summary>
    Public Property CalDate() As Date
        Get
            Return m_CalDate
        End Get
        Set(ByVal value As Date)
            m_CalDate = value
        End Set
    End Property

    ''' <summary>Date of the calibration shown by the PC's clock.</summary>
    Public Property CalDatePC() As Date
        Get
            Return m_CalDatePC
        End Get
        Set(ByVal value As Date)
            m_CalDatePC = value
        End Set
    End Property

    Public Property Model() As String
        Get
            Return m_Model
        End Get
        Set(ByVal value As String)
            m_Model = value
        End Set
    End Property

    ''' <summary>RELNO of the record shown; -1 for a station result.</summary>
    Public Property RELNO() As Integer
        Get
            Return m_RELNO
        End Get
        Set(ByVal value As Integer)
            m_RELNO = value
        End Set
    End Property

    Public Property SEQNO() As Integer
        Get
            Return m_SEQNO
        End Get
        Set(ByVal value As Integer)
            m_SEQNO = value
        End Set
    End Property

    ''' <summary>-1 when the record is a station result (SDMRESULT), 0 for a detector's record.</summary>
    Public Property SdmUsb() As Integer
        Get
            Return m_SdmUsb
        End Get
        Set(ByVal value As Integer)
            m_SdmUsb = value
        End Set
    End Property

    Public Property Temperature() As String
        Get
            Return m_Temperature
        End Get
        Set(ByVal value As String)
            m_Temperature = value
        End Set
    End Property

    Public Property Humidity() As String
        Get
            Return m_Humidity
        End Get
        Set(ByVal value As String)
            m_Humidity = value
        End Set
    End Property

    ''' <summary>
    ''' Prints the record shown: the header fields, the station's judgements, temperature and
    ''' humidity when there are any, and the sensor list as a table (one page, printer of the
    ''' settings or the default printer).
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        If MessageBox.Show(g_ClsAppMessage.GetMessage("Message037"), Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.Cancel Then Return
        PrintLandscape(AddressOf pr_PrintPage)
    End Sub

    ''' <summary>
    ''' Prints one landscape page drawn by page, to the printer of the settings or the default
    ''' printer; an error is logged and reported.
    ''' </summary>
    Private Sub PrintLandscape(ByVal page As System.Drawing.Printing.PrintPageEventHandler)
        Try
            Dim pr As New BitmapPrintDocument
            If g_ClsOther.ExistPrinter(g_Setting.Printer) Then
                pr.PrinterSettings.PrinterName = g_Setting.Printer
            End If
            pr.DefaultPageSettings.Landscape = True
            AddHandler pr.PrintPage, page
            pr.Print()
            pr.Dispose()
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            MessageBox.Show(g_ClsAppMessage.GetMessage("Message000"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the calibration certificate of the record shown (enabled by frmLog for a passed
    ''' calibration), filled from it: model, serial, station, user, date, judgements, and per sensor
    ''' the cells of the sensor list in frmLog's order (gas(range), span before, after, result,
    ''' warning, alarm, alarm H, zero applied, before, after, result, applied gas). Its Print button
    ''' (OK) prints it.
    ''' </summary>
    Private Sub btnCertificate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCertificate.Click
        Dim frm As New frmCertificate
        frm.txtModel_val.Text = Model : frm.txtSerial_val.Text = txtSerialNo.Text : frm.txtStation_val.Text = txtStationID.Text : frm.txtUser_val.Text = txtUserID.Text
        frm.txtOverallResult_val.Text = GeneralJudge : frm.txtLump_val.Text = AlarmJudge : frm.txtbuzzer_val.Text = BuzzerJudge : frm.CalDate = CalDate
        Dim boxes() As String = {"Before", "After", "span_result", "_1st", "_2nd", "_3rd", "Zero_apply", "Zero_before", "Zero_after", "Zero_result", "Cons"}
        For i As Integer = 1 To Math.Min(lvwSensor.Items.Count, 6)
            Dim cells As ListViewItem.ListViewSubItemCollection = lvwSensor.Items(i - 1).SubItems
            Dim gas() As String = cells(0).Text.TrimEnd(")"c).Split("("c)
            For Each box As String In New String() {"", "Zero", "alarm"}
                frm.Controls.Find("txtGas" & i & box, True)(0).Text = gas(0)
            Next
            If gas.Length > 1 Then frm.Controls.Find("txtGas" & i & "Range", True)(0).Text = gas(1)
            For c As Integer = 1 To Math.Min(cells.Count - 1, boxes.Length)
                frm.Controls.Find("txtGas" & i & boxes(c - 1), True)(0).Text = cells(c).Text
            Next
        Next
        ' The certificate is drawn as shown while the window is still open: closed, its boxes count as hidden.
        Dim shown As Bitmap = Nothing
        AddHandler frm.FormClosing, Sub() If frm.DialogResult = DialogResult.OK Then shown = DrawShown(frm.pnlBase)
        If frm.ShowDialog() = DialogResult.OK Then PrintCertificate(shown)
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' The control as shown, with its visible controls on it. Mono's DrawToBitmap draws a control
    ''' without its children, so each is drawn in its place, back to front.
    ''' </summary>
    Private Shared Function DrawShown(ByVal ctl As Control) As Bitmap
        Dim bmp As New Bitmap(ctl.Width, ctl.Height)
        ctl.DrawToBitmap(bmp, New Rectangle(0, 0, ctl.Width, ctl.Height))
        Using g As Graphics = Graphics.FromImage(bmp)
            For i As Integer = ctl.Controls.Count - 1 To 0 Step -1
                Dim c As Control = ctl.Controls(i)
                If c.Visible AndAlso c.Width > 0 AndAlso c.Height > 0 Then
                    Using part As Bitmap = DrawShown(c)
                        g.DrawImage(part, c.Left, c.Top)
                    End Using
                End If
            Next
        End Using
        Return bmp
    End Function

    ''' <summary>
    ''' Prints the certificate image on one landscape page, scaled to the margins.
    ''' </summary>
    Private Sub PrintCertificate(ByVal bmp As Bitmap)
        PrintLandscape(Sub(s As Object, e As System.Drawing.Printing.PrintPageEventArgs)
                           Dim area As Rectangle = e.MarginBounds
                           Dim k As Single = Math.Min(CSng(area.Width / bmp.Width), CSng(area.Height / bmp.Height))
                           e.Graphics.DrawImage(bmp, area.Left, area.Top, bmp.Width * k, bmp.Height * k)
                       End Sub)
        bmp.Dispose()
    End Sub

    ''' <summary>
    ''' Mono lays out no hidden control: pnlPrint, hidden while the header is docked in frmLog and
    ''' scaled to the font, keeps its design place, past the right edge. When it is shown it is put
    ''' back at the right edge, in front of the date box that it may cover in a narrow window.
    ''' </summary>
    Private Sub pnlPrint_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlPrint.VisibleChanged
        If Not pnlPrint.Visible Then Return
        pnlPrint.Left = ClientSize.Width - pnlPrint.Width - 4
        pnlPrint.BringToFront()
    End Sub

    Private Sub pr_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim g As Graphics = e.Graphics
        Dim area As Rectangle = e.MarginBounds
        Dim fnt As New Font(Me.Font.FontFamily, 9)
        Dim lineH As Single = fnt.GetHeight(g) + 2
        Dim y As Single = area.Top

        ' Header lines as on the screen.
        Dim lines As New List(Of String)
        lines.Add(lblSerialNo.Text & " " & txtSerialNo.Text & "    " & lblStationID.Text & " " & txtStationID.Text & "    " & lblUserID.Text & " " & txtUserID.Text)
        lines.Add(lblDateTime.Text & " " & txtDateTime.Text)
        If pnlHistoryDetailTrend.Visible Then lines.Add(lblSampleCount.Text & " " & txtSampleCount.Text & "    " & lblSampleInterval.Text & " " & txtSampleInterval.Text)
        If pnlOperator.Visible Then lines.Add(lblOperator.Text & " " & txtOperator.Text)
        Dim judge As String = ""
        For Each s As String In New String() {GeneralJudge, AlarmJudge, BuzzerJudge}
            If Trim(s) <> "" Then judge &= IIf(judge = "", "", " / ") & Trim(s)
        Next
        If judge <> "" Then lines.Add(judge)
        If Trim(Temperature) <> "" OrElse Trim(Humidity) <> "" Then lines.Add(Trim(Temperature) & " °C    " & Trim(Humidity) & " %RH")
        For Each s As String In lines
            g.DrawString(s, fnt, Brushes.Black, area.Left, y)
            y += lineH
        Next
        y += lineH

        If txtMemo.Visible Then
            g.DrawString(txtMemo.Text, fnt, Brushes.Black, New RectangleF(area.Left, y, area.Width, area.Bottom - y))
            fnt.Dispose()
            Return
        End If

        ' The sensor list, its columns scaled to the page width.
        Dim total As Integer = 0
        For Each col As ColumnHeader In lvwSensor.Columns
            total += Math.Max(col.Width, 0)
        Next
        If total = 0 Then
            fnt.Dispose()
            Return
        End If
        Dim rows As New List(Of String())
        Dim head(lvwSensor.Columns.Count - 1) As String
        For c As Integer = 0 To lvwSensor.Columns.Count - 1
            head(c) = lvwSensor.Columns(c).Text
        Next
        rows.Add(head)
        For Each item As ListViewItem In lvwSensor.Items
            Dim cells(lvwSensor.Columns.Count - 1) As String
            For c As Integer = 0 To Math.Min(item.SubItems.Count, cells.Length) - 1
                cells(c) = item.SubItems(c).Text
            Next
            rows.Add(cells)
        Next
        Using sf As New StringFormat(StringFormatFlags.NoWrap)
            sf.Trimming = StringTrimming.EllipsisCharacter
            For r As Integer = 0 To rows.Count - 1
                If y + lineH > area.Bottom Then Exit For
                Dim x As Single = area.Left
                For c As Integer = 0 To lvwSensor.Columns.Count - 1
                    Dim w As Single = area.Width * Math.Max(lvwSensor.Columns(c).Width, 0) / total
                    g.DrawRectangle(Pens.Black, x, y, w, lineH)
                    g.DrawString(rows(r)(c), fnt, Brushes.Black, New RectangleF(x + 2, y + 1, w - 4, lineH - 1), sf)
                    x += w
                Next
                y += lineH
            Next
        End Using
        fnt.Dispose()
    End Sub

End Class
