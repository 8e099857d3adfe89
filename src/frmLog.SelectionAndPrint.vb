' Sets up the history window for the context it was opened from and selects tree nodes and list
' rows on request. It also sorts the list view by column and writes the rows shown in lvwHistory
' to a file, to the clipboard or to a printer. MakeHistoryStream turns those rows, headed by the
' path of the selected tree node, into a text stream that feeds all three outputs. Printing keeps
' its state in form fields between PrintPage calls: btnPrint_Click fills m_PrintAttr, m_SRforPrint
' and m_CountPage before Print, and pdcHistory_Print reads them page by page.
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Management
Imports System.IO
Imports System.EventArgs
Imports System.Text
Imports System.Data.OleDb
Imports JRO

Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

#Region "Member variables"
#End Region

    ''' <summary>
    ''' Forces the serial-number filter only, then rebuilds the tree only when refresh is True, with
    ''' m_DoNotExec held True for the duration of the rebuild.
    ''' </summary>
    Public Sub SelectDevice(ByVal sno As String, ByVal refresh As Boolean)

        chkSerialNo.Checked = True
        chkStationID.Checked = False
        chkUserID.Checked = False

        If refresh Then
            m_DoNotExec = True
            RefreshHistoryTree()
            m_DoNotExec = False
        End If

        Dim tn As TreeNode
        ' Only top-level nodes are compared with sno. Every match is expanded, and when several
        ' match, the last one stays selected.
        For Each tn In tvwHistory.Nodes
            If tn.Text = sno Then
                tvwHistory.SelectedNode = tn
                tn.Expand()
            End If
        Next

    End Sub

    ''' <summary>
    ''' Sets the filter check boxes by where the form was opened from: MAIN restores the saved
    ''' settings, DEVICE keeps only the serial-number filter, and RESULT clears all three. Any other
    ''' value leaves the boxes as they are.
    ''' </summary>
    Public Sub initialView()

        ' Held True through every change below until the tree has been rebuilt once, then cleared
        ' at the end.
        m_DoNotExec = True

        If m_whereFrom = enumWhereFrom.MAIN Then
            chkSerialNo.Checked = g_Setting.frmLog_chkSerialNo
            chkStationID.Checked = g_Setting.frmLog_chkStationID
            chkUserID.Checked = g_Setting.frmLog_chkUserID

        ElseIf m_whereFrom = enumWhereFrom.DEVICE Then
            chkSerialNo.Checked = True
            chkStationID.Checked = False
            chkUserID.Checked = False

        ElseIf m_whereFrom = enumWhereFrom.RESULT Then
            chkSerialNo.Checked = False
            chkStationID.Checked = False
            chkUserID.Checked = False

        End If

        ' With no filter checked, grpBase is shown and the date option is set first; a MAIN
        ' opening then restores the saved type option on top. With any filter checked, the group
        ' is hidden and the type option is forced.
        If chkSerialNo.Checked = False And chkStationID.Checked = False And chkUserID.Checked = False Then
            grpBase.Visible = True
            rdbDate.Checked = True
            If m_whereFrom = enumWhereFrom.MAIN Then
                rdbType.Checked = g_Setting.frmLog_rdbType
            End If
        Else
            grpBase.Visible = False
            rdbType.Checked = True
        End If

        RefreshHistoryTree()
        m_DoNotExec = False

    End Sub

    ''' <summary>
    ''' Selects the top-level node named nodeName, then its child whose text is the year and month
    ''' of dt, and finally highlights list rows for serialNo at exactly dt.
    ''' </summary>
    Public Sub SelectCalTestLog(ByVal serialNo As String, ByVal nodeName As String, ByVal dt As DateTime)

        ' Custom format of a four-digit year, the culture's date separator and a two-digit month,
        ' compared below with the child node texts.
        Dim ym As String = Format(dt, "yyyy/MM")

        chkSerialNo.Checked = False
        chkStationID.Checked = False
        chkUserID.Checked = False
        rdbType.Checked = True

        ' If no child matches ym, the top-level node stays selected. If nodeName is not found, the
        ' selection is left unchanged.
        Dim tn1, tn2 As TreeNode
        For Each tn1 In tvwHistory.Nodes
            If tn1.Text = nodeName Then
                tvwHistory.SelectedNode = tn1
                For Each tn2 In tn1.Nodes
                    If tn2.Text = ym Then
                        tvwHistory.SelectedNode = tn2
                        Exit For
                    End If
                Next
                Exit For
            End If
        Next

        With lvwHistory
            .BeginUpdate()
            ' Column 5 holds date/time text, and the rows are sorted newest first before the
            ' search below.
            .ListViewItemSorter = m_Comp.Sorter(5, General.Comparer.SortOrder.Descending, General.Comparer.SortType.ByDateTime)
            .Sort()
            .EndUpdate()
        End With

        Dim lvi As ListViewItem
        For Each lvi In lvwHistory.Items
            ' Both the serial number in column 1 and the parsed date in column 5 must equal the
            ' arguments. Every matching row is selected, not only the first. CDate throws if a
            ' column-5 text is not a date.
            If lvi.SubItems(1).Text = serialNo And CDate(lvi.SubItems(5).Text) = dt Then
                lvi.Selected = True
            End If
        Next

    End Sub

    ''' <summary>
    ''' Each click on a column header re-sorts the list by that column.
    ''' </summary>
    Private Sub lvwHistory_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwHistory.ColumnClick

        Try
            ' When the first column header equals message String141, the click is ignored.
            If sender.Columns(0).Text = g_ClsAppMessage.GetMessage("String141") Then
                Return
            End If

            sender.BeginUpdate()

            Dim SortKind As General.Comparer.SortType
            ' Column 0 sorts numerically only when the list has more than one column; column 5
            ' sorts as date/time, and any other column sorts as text.
            If lvwHistory.Columns.Count > 1 AndAlso e.Column = 0 Then
                SortKind = General.Comparer.SortType.ByDecimal
            ElseIf e.Column = 5 Then
                SortKind = General.Comparer.SortType.ByDateTime
            Else
                SortKind = General.Comparer.SortType.ByString
            End If

            ' The current sorter is cast to General.Comparer and indexed by the clicked column.
            ' Not is applied to that value, and the result is the order given to the new sorter. A
            ' sorter of another type makes the cast throw into the Catch below.
            sender.ListViewItemSorter = m_Comp.Sorter(e.Column, Not CType(sender.ListViewItemSorter, General.Comparer)(e.Column), SortKind)
            sender.Sort()
            sender.EndUpdate()
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Dim strMessage As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    '「閉じる」ボタン押時
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Current values are written back only when the form was opened from MAIN, matching
        ' initialView, which restores them only in that case.
        If m_whereFrom = enumWhereFrom.MAIN Then WriteCurrentValue()
        Close()
    End Sub

    '閉じる時
    Private Sub frmHistory_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        ' Detaches from the owner and disposes the form before asking the main form to refresh its
        ' device list.
        Owner.RemoveOwnedForm(Me)
        Dispose()
        g_MainForm.RefreshDeviceList()

    End Sub

    ''' <summary>
    ''' Prepares per-column print attributes and the tab-separated stream, then starts printing. The
    ''' pages themselves are drawn by pdcHistory_Print.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click

        Try
            Dim strMessage As String = g_ClsAppMessage.GetMessage("Message037")
            If MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.Cancel Then Return
            Dim strPrinterDevice As String

            ' A configured printer that is not found falls back to an empty name, which leaves the
            ' document's default printer in place.
            If g_ClsOther.ExistPrinter(g_Setting.Printer) Then
                strPrinterDevice = g_Setting.Printer
            Else
                strPrinterDevice = ""

            End If


            ' Set up the printing text format
            Dim sf1 As New StringFormat
            sf1.Alignment = StringAlignment.Near

            Dim sf2 As New StringFormat
            sf2.Alignment = StringAlignment.Far

            Dim sf3 As New StringFormat
            sf3.Alignment = StringAlignment.Center

            'Get screen DPI versus default DPI rate
            Dim RateScreenDpiToCurrentDpi As Single

            ' Widths are scaled by the print font size over the form font size. For example,
            ' m_fntNormalSize 9 with a form font of 12 gives 0.75, so a 120-pixel column prints 90
            ' units wide.
            RateScreenDpiToCurrentDpi = m_fntNormalSize / Me.Font.Size

            ' One entry per list column, in the same order as the tab-separated fields that
            ' pdcHistory_Print splits. A column whose width is 0 is skipped when printing.
            ReDim m_PrintAttr(lvwHistory.Columns.Count - 1)

            Dim intCol As Int16
            For intCol = 0 To lvwHistory.Columns.Count - 1
                m_PrintAttr(intCol).Width = lvwHistory.Columns(intCol).Width * RateScreenDpiToCurrentDpi
                Select Case lvwHistory.Columns(intCol).TextAlign
                    Case HorizontalAlignment.Center
                        m_PrintAttr(intCol).StrFormat = sf3
                    Case HorizontalAlignment.Left
                        m_PrintAttr(intCol).StrFormat = sf1
                    Case HorizontalAlignment.Right
                        m_PrintAttr(intCol).StrFormat = sf2
                End Select
            Next

            '印刷データの作成
            Dim ms As System.IO.MemoryStream = MakeHistoryStream(vbTab)
            ' Kept in a field because the reader must stay open and keep its position across the
            ' PrintPage calls for successive pages.
            m_SRforPrint = New System.IO.StreamReader(ms)

            Dim pr As New BitmapPrintDocument

            If strPrinterDevice <> "" Then
                pr.PrinterSettings.PrinterName = strPrinterDevice
            End If

            'Margins
            pr.DefaultPageSettings.Margins.Left = 10
            ' Margins are in hundredths of an inch, so the bottom margin of 80 is 0.8 inch.
            pr.DefaultPageSettings.Margins.Right = 40
            pr.DefaultPageSettings.Margins.Top = 40
            pr.DefaultPageSettings.Margins.Bottom = 80
            pr.DefaultPageSettings.Landscape = False

            '最初は１ページ目
            m_CountPage = 1

            '印刷物のチェックでこの名前が見られる
            pr.DocumentName = Application.ProductName
            ' Because m_CountPage was reset to 1 above, the first PrintPage call counts the pages
            ' and reads the header lines.
            AddHandler pr.PrintPage, AddressOf pdcHistory_Print
            Try
                pr.Print()
            Catch ex As System.ComponentModel.Win32Exception
                ' A Win32Exception from Print is only written to debug output; no message box is
                ' shown for it.
                Debug.WriteLine(ex.ErrorCode)
            End Try

        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Dim strMessage As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the same history stream as the print and clipboard paths to a user-chosen file,
    ''' delimited by the separator() result. Cancel returns without writing.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        Try
            Dim sfd As New System.Windows.Forms.SaveFileDialog

            sfd.FileName = "Sample.csv"
            sfd.OverwritePrompt = True
            sfd.Filter = "Text files (*.csv)|*.csv|All files (*.*)|*.*"

            If sfd.ShowDialog() = DialogResult.Cancel Then Exit Sub

            Dim fs As FileStream
            Dim ms As MemoryStream
            Dim sr As StreamReader
            Dim sw As StreamWriter

            '保存用ファイルデータの取得
            ms = MakeHistoryStream(separator())
            sr = New StreamReader(ms)
            Dim strLog As String = sr.ReadToEnd()
            sr.Close()
            fs = New System.IO.FileStream(sfd.FileName, FileMode.Create)
            ' Encoding.Default is the system's ANSI code page, so the file is written in that
            ' encoding. Closing the writer also closes fs.
            sw = New System.IO.StreamWriter(fs, System.Text.Encoding.Default)
            sw.Write(strLog)
            sw.Close()

        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Dim strMessage As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the history as tab-separated text. SetDataObject with True keeps the text on the
    ''' clipboard after the application exits.
    ''' </summary>
    Private Sub btnClipBoard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClipBoard.Click

        Try
            '保存用ファイルデータの取得
            Dim ms As MemoryStream = MakeHistoryStream(vbTab)
            Dim sr As New StreamReader(ms)
            Dim strLog As String = sr.ReadToEnd()
            sr.Close()
            '転送
            System.Windows.Forms.Clipboard.SetDataObject(strLog, True)

        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Dim strMessage As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Prefixes the list data with the selected node's full path. The loop climbs from the node to
    ''' the root and prepends each text, with three spaces between levels, so a child Y under root X
    ''' yields X   Y. With no node selected, the name is empty.
    ''' </summary>
    Private Function MakeHistoryStream(ByVal sep As String) As MemoryStream

        Dim tn As TreeNode = tvwHistory.SelectedNode
        Dim strSelectedNodeName As String = ""
        Dim strSpace As String = ""
        While Not tn Is Nothing
            strSelectedNodeName = tn.Text & strSpace & strSelectedNodeName
            tn = tn.Parent
            strSpace = "   "
        End While

        ' The delimiter chosen by the caller is passed through unchanged.
        Return g_ClsOther.ListView2Stream(lvwHistory, strSelectedNodeName, sep)

    End Function

    ''' <summary>
    ''' Draws one page per call. The first call also counts the total pages and stores the title
    ''' line. Every page then prints the title and time, the page number out of the total, the
    ''' column header and as many body rows as fit.
    ''' </summary>
    Private Sub pdcHistory_Print(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Try
            Dim fntTitle As New Font(System.Windows.Forms.SystemInformation.MenuFont.Name, 14, FontStyle.Bold)
            Dim fntHeader As New Font(System.Windows.Forms.SystemInformation.MenuFont.Name, 11, FontStyle.Bold)
            Dim fntBody As New Font(Me.Font.Name, m_fntNormalSize, FontStyle.Regular)
            Dim br1 As New SolidBrush(Color.Black)
            Dim blackpen As New Pen(Color.Black, 1)
            Dim blackpen2 As New Pen(Color.Black, 2)
            Dim cstrSeparater As String = vbTab
            Dim sf1 As New StringFormat
            sf1.Alignment = StringAlignment.Near
            Dim sf2 As New StringFormat
            sf2.Alignment = StringAlignment.Far

            ' Row pitch is the body font height plus 2. BodyLines is how many such rows fit in the
            ' margin box: for example, 900 high at 20 per row gives 45.
            Dim RowHeight As Integer = CType(fntBody.GetHeight(e.Graphics) + 2, Int32)
            Dim BodyLines As Integer = CType(e.MarginBounds.Height / RowHeight, Int32)

            Dim CurrentLines As Integer = 0

            ' Half the font height is added after each column as a gap.
            Dim SpaceAfterNum As Int16 = CType(fntBody.Height / 2, Int16)

            Dim strPrint As String = ""

            '２ページ以降は１行目から
            If m_CountPage = 1 Then
                '見出し行を読み飛ばす
                strPrint = m_SRforPrint.ReadLine()

                '2行目は項目行
                strPrint = m_SRforPrint.ReadLine()

                '総ページ数を数える
                m_TotalPage = 1
                Dim intLines As Integer = 0
                Dim lngBodyLine As Integer = 0
                ' Each page spends 3 rows on the title block and 1 on the column header, so 4 rows
                ' of overhead are counted per page.
                lngBodyLine = lngBodyLine + 3
                lngBodyLine = lngBodyLine + 1 '項目行

                Dim intLine2 As Integer = lngBodyLine
                ' Simulates the layout: body rows start at row 4, and a page break is counted once
                ' a row passes BodyLines - 1 while more lines remain. With BodyLines 45 and 100
                ' data lines, breaks fall after 41 and 82 lines and lngBodyLine ends at 12, so the
                ' ceiling below gives 112/45 rounded up, which is 3 pages.
                Do
                    strPrint = m_SRforPrint.ReadLine()
                    If strPrint Is Nothing Then Exit Do
                    intLines = intLines + 1
                    intLine2 = intLine2 + 1
                    If intLine2 > BodyLines - 1 And m_SRforPrint.Peek() > -1 Then
                        lngBodyLine = lngBodyLine + 3
                        lngBodyLine = lngBodyLine + 1
                        intLine2 = 4
                        m_TotalPage = m_TotalPage + 1
                    End If
                Loop
                ' -Int(-x) is the ceiling of x, and this value replaces the count kept in the
                ' loop.
                m_TotalPage = CType(-Int(-((intLines + lngBodyLine) / BodyLines)), Int32)

                'ファイルポインタを先頭に戻す
                m_SRforPrint.BaseStream.Seek(0, SeekOrigin.Begin)

                '見だし取得
                m_HeaderTitle = m_SRforPrint.ReadLine()
                ' Format G is the culture's short date with long time. It is taken on the first
                ' page only, so every page shows the same time.
                m_HeaderDateTime = Format(Now, "G")
            End If

            Dim PositionTop As Integer

            'header 見出し
            PositionTop = e.MarginBounds.Top + ((CurrentLines) * RowHeight)
            e.Graphics.DrawString(m_HeaderTitle, fntTitle, br1, e.MarginBounds.Left, PositionTop, sf1)
            e.Graphics.DrawString(m_HeaderDateTime, fntHeader, br1, e.MarginBounds.Right, PositionTop, sf2)

            CurrentLines = CurrentLines + 1
            PositionTop = e.MarginBounds.Top + ((CurrentLines) * RowHeight)
            ' Row 1 carries the page number out of the total. The +2 after it leaves row 2 blank
            ' and puts the column header on row 3.
            e.Graphics.DrawString(m_CountPage & " / " & m_TotalPage, fntHeader, br1, e.MarginBounds.Right, PositionTop, sf2)
            CurrentLines = CurrentLines + 2

            '２ページ以降は属性を変える
            If m_CountPage = 1 Then

                'Colum Header
                m_LogColName = m_SRforPrint.ReadLine()

            End If
            ' The column-header line read on the first page is kept in m_LogColName and reused on
            ' later pages.
            Dim strPrint2 As String = m_LogColName
            PositionTop = e.MarginBounds.Top + ((CurrentLines) * RowHeight)
            Dim Cnt As Integer = 1
            Dim LeftMgn As Integer = 0

            Dim SubStr As String
            ' Splits on tabs with InStr. Cnt is 1-based, so field n uses m_PrintAttr(n-1). The
            ' loop stops once the remaining text is empty, so an empty field after a final tab is
            ' not drawn.
            Do
                If InStr(strPrint2, cstrSeparater) > 0 Then
                    SubStr = VB.Left(strPrint2, InStr(strPrint2, cstrSeparater) - 1)
                    strPrint2 = Mid(strPrint2, InStr(strPrint2, cstrSeparater) + 1)
                ElseIf strPrint2 = "" Then
                    Exit Do
                Else
                    SubStr = strPrint2
                    strPrint2 = ""
                End If

                'Print the element
                If m_PrintAttr(Cnt - 1).Width <> 0 Then
                    ' Each cell is clipped to its column width plus the gap and aligned by that
                    ' column's StringFormat. Zero-width columns neither draw nor advance the x
                    ' offset.
                    e.Graphics.DrawString(SubStr, fntBody, br1, _
                                          New RectangleF(e.MarginBounds.Left + LeftMgn, PositionTop, m_PrintAttr(Cnt - 1).Width + SpaceAfterNum, fntBody.GetHeight(e.Graphics)), _
                                          m_PrintAttr(Cnt - 1).StrFormat)
                    LeftMgn = CType(LeftMgn + (m_PrintAttr(Cnt - 1).Width + SpaceAfterNum), Int32)
                End If
                Cnt = Cnt + 1
            Loop

            'Draw the line
            CurrentLines = CurrentLines + 1
            ' The rule is drawn one font height below the header text, not at the next row pitch.
            PositionTop = CType(PositionTop + fntBody.GetHeight(e.Graphics), Int32)
            e.Graphics.DrawLine(blackpen, e.MarginBounds.Left, PositionTop, e.MarginBounds.Right, PositionTop)

            ' Body rows are drawn until CurrentLines reaches BodyLines or the stream ends.
            Do While CurrentLines < BodyLines
                strPrint2 = m_SRforPrint.ReadLine()
                If strPrint2 Is Nothing Then Exit Do


                PositionTop = e.MarginBounds.Top + ((CurrentLines) * RowHeight)
                Dim Cnt2 As Integer = 1
                Dim LeftMgn2 As Integer = 0

                'Print the body element 
                Dim SubStr2 As String
                ' Splits and draws each data line the same way as the header line.
                Do
                    If InStr(strPrint2, cstrSeparater) > 0 Then
                        SubStr2 = VB.Left(strPrint2, InStr(strPrint2, cstrSeparater) - 1)
                        strPrint2 = Mid(strPrint2, InStr(strPrint2, cstrSeparater) + 1)
                    ElseIf strPrint2 = "" Then
                        Exit Do
                    Else
                        SubStr2 = strPrint2
                        strPrint2 = ""
                    End If

                    'Print the element
                    If m_PrintAttr(Cnt2 - 1).Width <> 0 Then
                        e.Graphics.DrawString(SubStr2, fntBody, br1, _
                                              New RectangleF(e.MarginBounds.Left + LeftMgn2, PositionTop, m_PrintAttr(Cnt2 - 1).Width + SpaceAfterNum, fntBody.GetHeight(e.Graphics)), _
                                              m_PrintAttr(Cnt2 - 1).StrFormat)
                        LeftMgn2 = CType(LeftMgn2 + (m_PrintAttr(Cnt2 - 1).Width + SpaceAfterNum), Int32)
                    End If
                    Cnt2 = Cnt2 + 1
                Loop

                CurrentLines = CurrentLines + 1
            Loop

            m_CountPage = m_CountPage + 1
            '何かしら読み込んでいればページが終わるまで印字し、まだ次に読み込む内容があるかを確認して次ページ印字を指示する。
            If strPrint2 IsNot Nothing And m_SRforPrint.Peek() > -1 Then
                e.HasMorePages = True
            Else
                e.HasMorePages = False
            End If
            ' The fonts, brush, pens and formats are created on every page and released here.
            fntTitle.Dispose()
            fntHeader.Dispose()
            fntBody.Dispose()
            br1.Dispose()
            blackpen.Dispose()
            blackpen2.Dispose()
            sf1.Dispose()
            sf2.Dispose()
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Dim strMessage As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

#Region " UI表現 "

#Region " デザイナーで生成するメンバ "


#End Region

#End Region

End Class
