' Handles the log form's import and network dialogs, prints the selected history as a
' tab-separated report, saves four form options to the database and controls deletion from the
' history tree. Printing runs in stages: btnReport_Click picks the calibration and test sections
' from the selected tree node, MakeStream serialises the two list views into a memory stream, and
' pdcCalTest_Print reads that stream page by page through the shared reader m_SRforPrint, with
' prtColumnName drawing each section heading. Page state (m_CountPage, m_TotalPage, header text
' and column lines) lives in form fields, and m_CountPage must be 1 before Print starts. The
' delete menu item is enabled by mnuTree_Popup, and its click handler repeats the node checks
' while polling is paused.
Option Strict Off
Option Explicit On

Imports DockingE2.General

Imports JRO
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports System.IO


Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

#Region "Const var"

#End Region

#Region "Controls"
#End Region

#Region "Load form"
    ''' <summary>
    ''' Opens frmRead modally and disposes it. The global g_isCancel is read after the dialog has
    ''' closed, and only when it is False does the handler rerun rdb_CheckedChanged with the same
    ''' sender and arguments.
    ''' </summary>
    Private Sub btnImport2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport2.Click

        Dim frmR As New frmRead

        frmR.ShowDialog()
        frmR.Dispose()
        If g_isCancel = False Then
            rdb_CheckedChanged(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as btnImport2_Click but with frmNetwork: modal dialog, dispose, then
    ''' rdb_CheckedChanged runs again only when g_isCancel is False.
    ''' </summary>
    Private Sub btnNetwork_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNetwork.Click

        Dim frmR As New frmNetwork

        frmR.ShowDialog()
        frmR.Dispose()
        If g_isCancel = False Then
            rdb_CheckedChanged(sender, e)
        End If
    End Sub
#End Region

#Region "Print"
    ''' <summary>
    ''' Confirms with the user, decides from the selected history node which sections to print,
    ''' builds the report stream and starts printing. Any failure, including a null SelectedNode,
    ''' lands in the outer Catch, which logs the stack trace and shows Message000.
    ''' </summary>
    Private Sub btnReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnReport.Click

        Try

            Dim MSG As String = g_ClsAppMessage.GetMessage("Message037")

            ' Cancel in the Message037 box ends the handler before anything is built or printed.
            If MessageBox.Show(MSG, Application.ProductName, MessageBoxButtons.OKCancel, _
                               MessageBoxIcon.Question) = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If


            Dim prtCal As Boolean
            Dim prtTest As Boolean

            Dim printName As String
            ' If the configured printer no longer exists, printName stays empty and the document
            ' keeps the system default printer.
            If g_ClsOther.ExistPrinter(g_Setting.Printer) = True Then
                printName = g_Setting.Printer
            Else
                printName = ""
            End If


            Dim target As String = ""
            Dim title As String = ""    'header of print'

            ' ImageIndex 22, 25 or 28 prints both sections with an empty target. Index 2 at the
            ' root also prints both. Under a parent with index 5 it prints only calibration, under
            ' index 6 only test, and under any other parent neither; a child node keeps an empty
            ' title. Any other index leaves both flags False, so only the header and column lines
            ' reach the stream.
            Select Case tvwHistory.SelectedNode.ImageIndex
                Case 22, 25, 28
                    prtCal = True
                    prtTest = True
                    target = ""
                    title = g_ClsAppMessage.GetMessage("String510")     'Calibration and Test'
                Case 2
                    If tvwHistory.SelectedNode.Parent Is Nothing Then
                        prtCal = True
                        prtTest = True
                        title = g_ClsAppMessage.GetMessage("String510")     'Calibration and Test'
                    Else
                        Select Case tvwHistory.SelectedNode.Parent.ImageIndex
                            Case 5
                                prtCal = True
                                prtTest = False
                            Case 6
                                prtCal = False
                                prtTest = True
                            Case Else
                                prtCal = False
                                prtTest = False
                        End Select
                    End If
                    ' For index-2 nodes the node text becomes the target passed to prtCalLog and
                    ' prtTestLog.
                    target = tvwHistory.SelectedNode.Text
            End Select

            ' Both run before MakeStream, which serialises whatever lvwPrint and lvwPrintTest hold
            ' at that moment.
            If prtCal Then prtCalLog(target)
            If prtTest Then prtTestLog(target)

            ' Data Copy to stream
            Dim o As MemoryStream
            o = MakeStream(vbTab, title, prtCal, prtTest)

            ' The reader is a form field because pdcCalTest_Print consumes it across several
            ' PrintPage events.
            m_SRforPrint = New StreamReader(o)

            Dim pdcDoc As New BitmapPrintDocument()
            If printName <> "" Then
                pdcDoc.PrinterSettings.PrinterName = printName
            End If

            ' Margins are in hundredths of an inch. m_CountPage must be 1 before Print, because
            ' the page handler counts pages and reads the header lines only when it sees page 1.
            With pdcDoc
                .DefaultPageSettings.Margins.Left = 10
                .DefaultPageSettings.Margins.Right = 40
                .DefaultPageSettings.Margins.Top = 40
                .DefaultPageSettings.Margins.Bottom = 80
                .DefaultPageSettings.Landscape = True
                m_CountPage = 1
                .DocumentName = Application.ProductName

                ' pdcCalTest_Print runs once per page until it sets HasMorePages to False.
                AddHandler pdcDoc.PrintPage, AddressOf pdcCalTest_Print

                Try
                    'Printing'
                    pdcDoc.Print()
                Catch exp As System.ComponentModel.Win32Exception
                    ' A Win32Exception from Print is only written to the debug output, and no
                    ' message is shown to the user.
                    Debug.WriteLine(exp.ErrorCode)
                End Try
            End With

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            Dim MSG As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(MSG, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the report as text lines joined with sep: a title line, the calibration column names,
    ''' the test column names, then one row per list item starting with a "_CAL" or "_TEST" marker
    ''' followed by the cell texts. Both column lines are written even when their section is off,
    ''' because pdcCalTest_Print always reads three lines before the rows.
    ''' </summary>
    Private Function MakeStream(ByVal sep As String, ByVal SubTitle As String, ByVal isCal As Boolean, ByVal isTest As Boolean) As MemoryStream
        Dim i As Integer
        Dim itm As ListViewItem
        Dim stream As MemoryStream
        Dim sw As StreamWriter
        Dim shead As String = ""

        ' Walks from the selected node up to the root, prepending each text so the title reads
        ' root first, with three spaces between levels and before SubTitle. Example: root "A",
        ' selected child "B" and SubTitle "T" give "A   B   T". With no selected node the title is
        ' just SubTitle.
        Dim tn As TreeNode = tvwHistory.SelectedNode
        Dim LBL As String = ""
        Do Until tn Is Nothing
            shead = tn.Text & LBL & shead
            tn = tn.Parent
            LBL = "   "
        Loop
        shead = shead & LBL & SubTitle

        ' First Print
        stream = New MemoryStream()
        sw = New StreamWriter(stream)
        sw.Write(shead)
        sw.Write(vbNewLine)

        LBL = ""
        Dim col As ColumnHeader
        For Each col In lvwPrint.Columns
            sw.Write(LBL)
            sw.Write(col.Text)
            LBL = sep
        Next
        sw.Write(vbNewLine)
        LBL = ""
        For Each col In lvwPrintTest.Columns
            sw.Write(LBL)
            sw.Write(col.Text)
            LBL = sep
        Next
        sw.Write(vbNewLine)

        If isCal Then

            ' Each calibration row is "_CAL" followed by a separator before every column, so the
            ' marker is always the first tab-separated token. An item with fewer subitems than
            ' columns leaves those cells empty but still writes their separators, which keeps the
            ' token count fixed.
            For Each itm In lvwPrint.Items
                'The Display Type'
                sw.Write("_CAL")
                LBL = sep
                For i = 0 To lvwPrint.Columns.Count - 1
                    sw.Write(LBL)
                    If i >= itm.SubItems.Count Then
                        Debug.Print("why ???")
                    Else
                        sw.Write(itm.SubItems(i).Text)
                    End If
                    LBL = sep
                Next i
                sw.Write(vbNewLine)
            Next
        End If

        ' LBL still holds sep from the column-name loops, so each test row also starts with
        ' "_TEST" followed by a tab.
        If isTest Then
            For Each itm In lvwPrintTest.Items
                'The Display Type'
                sw.Write("_TEST")
                For i = 0 To lvwPrintTest.Columns.Count - 1
                    sw.Write(LBL)
                    sw.Write(itm.SubItems(i).Text)
                    LBL = sep
                Next i
                sw.Write(vbNewLine)
            Next
        End If

        ' The writer is flushed rather than disposed, because disposing it would close the
        ' MemoryStream. Seeking to the start lets the StreamReader created in btnReport_Click
        ' begin at the title line.
        sw.Flush()
        stream.Seek(0, SeekOrigin.Begin)
        Return stream
    End Function


    ''' <summary>
    ''' PrintPage handler. On page 1 it first scans the whole stream to work out the total page
    ''' count, then rewinds and reads the title. Every page then draws the title, the print time and
    ''' "page / total", and fills body lines from the stream until the page's line budget is used. A
    ''' change of "_CAL"/"_TEST" marker draws a section heading through prtColumnName.
    ''' </summary>
    Private Sub pdcCalTest_Print(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        Try
            ' this version  output as tab separeted values '
            'Class Print setting member'
            Dim fnt_CalTest As System.Drawing.Font
            Dim fntTitle As System.Drawing.Font
            Dim fntDate As System.Drawing.Font
            Dim brush As SolidBrush
            Dim penLine1 As Pen
            Dim penLine2 As Pen

            Dim PrintText As String

            Dim sepstr As String
            Dim ofs As Short

            Dim FmtCenter As StringFormat
            Dim FmtLeft As StringFormat
            Dim FmtRight As StringFormat

            Dim WordFindIn As String
            Dim buff As String

            Dim line_num As Integer
            Dim oldaline As String
            Dim max_line As Integer
            Dim head_line As Integer
            Dim s As String

            fntTitle = New Font(System.Windows.Forms.SystemInformation.MenuFont.Name, 14, FontStyle.Bold)
            fntDate = New Font(System.Windows.Forms.SystemInformation.MenuFont.Name, 11, FontStyle.Bold)
            fnt_CalTest = m_fntCalTest

            brush = New SolidBrush(Color.Black)
            penLine1 = New Pen(Color.Black, 1)
            penLine2 = New Pen(Color.Black, 2)
            FmtLeft = New StringFormat
            FmtLeft.Alignment = StringAlignment.Near
            FmtRight = New StringFormat
            FmtRight.Alignment = StringAlignment.Far
            FmtCenter = New StringFormat
            FmtCenter.Alignment = StringAlignment.Center

            sepstr = vbTab

            ' the height of line in print'
            Dim line_height As Integer
            ' Row pitch is the body font height plus two units, measured in the page Graphics
            ' units so that it matches MarginBounds.
            line_height = CInt(fnt_CalTest.GetHeight(e.Graphics) + 2)

            ' Calcurate the number of line of the inside of margin on the paper'
            Dim Maxline As Integer
            ' Lines per page are rounded to 6 plus a multiple of 3, leaving room for the 3-line
            ' page header and whole 3-line section headings. Example: height 620 and pitch 16 give
            ' 38.75, rounded to 39, then (39-6)/3 = 11 gives Maxline = 11*3+6 = 39. A height of
            ' 640 gives 40, which is trimmed to 39.
            Maxline = CInt(e.MarginBounds.Height / line_height)
            'margin line is title(3 line) and log name(sometimes 3 line).
            Maxline = CInt(Fix((Maxline - 6) / 3) * 3 + 6)

            buff = ""
            line_num = 0
            ofs = 0
            PrintText = ""
            oldaline = ""

            ' Page header(Logo and Date and Print page count)'
            Dim posY As Integer     'print line basic point'
            Dim ofs_item As Integer     'line index of log item'

            ' The page-1 pass skips the title and both column lines, then counts every remaining
            ' line into max_line and the heading lines needed into head_line.
            If m_CountPage = 1 Then
                buff = m_SRforPrint.ReadLine  ' skip header

                buff = m_SRforPrint.ReadLine  ' Read Column name 
                buff = m_SRforPrint.ReadLine  ' Read Column name 
                m_TotalPage = 1
                '[Page0 , count line index]
                max_line = 0

                ' head_line starts at 3 for the page header. ofs_item tracks the line position on
                ' a simulated page.
                head_line = 0                    '@Init
                head_line = head_line + 3
                ofs_item = head_line
                Do
                    buff = m_SRforPrint.ReadLine  ' Read first column is time stamp. 
                    If buff Is Nothing Then
                        Exit Do
                    End If

                    ' "CAL" "TEST"
                    If InStr(buff, sepstr) > 0 Then
                        s = Microsoft.VisualBasic.Left(buff, InStr(buff, sepstr) - 1)
                        If s = "_CAL" Or s = "_TEST" Then
                            If s <> oldaline Then
                                'may be next part print
                                head_line = head_line + 3 '@ cal/test line + item head line 
                                oldaline = s
                                'start Offset every Name line '
                                ofs_item = ofs_item + 3
                            End If
                        End If
                    End If

                    max_line = max_line + 1

                    ofs_item = ofs_item + 1
                    ' When the simulated page overflows, six more header lines are counted for the
                    ' next page, and the position restarts at 7, just past the page header and one
                    ' section heading.
                    If ofs_item > Maxline Then
                        ' at reach limit page, 
                        ' renew next page and re-print only Name line '
                        head_line = head_line + 3     '@Base Header + Marginline
                        head_line = head_line + 3     '@space next page
                        ofs_item = 7
                        m_TotalPage = m_TotalPage + 1
                    End If
                Loop
                ' Total pages is the ceiling of (rows + heading lines) / Maxline, computed as
                ' -Int(-x). Example: 50 rows, 9 heading lines and Maxline 39 give 59/39 = 1.51, so
                ' 2 pages.
                m_TotalPage = CInt(-Int(-((max_line + head_line) / Maxline)))
                ' Rewinds so the title can be read again. The two ReadLine calls further down on
                ' page 1 then take the column lines, which leaves the reader at the first row.
                m_SRforPrint.BaseStream.Seek(0, SeekOrigin.Begin)

                m_HeaderTitle = m_SRforPrint.ReadLine            'Read Header Title
                ' The time is captured once on page 1 in general date/time format, so every page
                ' shows the same time.
                m_HeaderDateTime = Format(Now, "G")
            End If


            ' line_num restarts at 0 on each page. The title sits on row 0, the page count on row
            ' 1, and the body starts on row 3.
            posY = e.MarginBounds.Top + line_num * line_height
            'Draw Title
            e.Graphics.DrawString(m_HeaderTitle, fntTitle, brush, e.MarginBounds.Left, posY, FmtLeft)
            'Draw Date and Time
            e.Graphics.DrawString(m_HeaderDateTime, fntDate, brush, e.MarginBounds.Right, posY, FmtRight)
            line_num = line_num + 1

            posY = e.MarginBounds.Top + line_num * line_height
            'Draw print page count
            e.Graphics.DrawString(m_CountPage & " / " & m_TotalPage, fntDate, brush, e.MarginBounds.Right, posY, FmtRight)
            line_num = line_num + 2

            ' PrintText is local and starts empty on every page, so the first row of each page
            ' redraws its section heading from these stored column lines.
            If m_CountPage = 1 Then
                '@ statistic format is same for from past, when rewind.
                m_LogColName = m_SRforPrint.ReadLine    ' Read log header for calibration
                m_LogColNameTest = m_SRforPrint.ReadLine    'Read log header for testing
            End If

            Dim tokenSpacing As Integer

            ' Stops when the line budget is reached or the stream ends. ReadLine returns Nothing
            ' at the end, and VB's = treats Nothing as equal to "", so both cases end the page.
            While line_num < Maxline
                buff = m_SRforPrint.ReadLine

                If buff = "" Then
                    '@ End-of-file reached '
                    Exit While
                End If

                ' ofs_item selects the column attributes in m_PrintAttr and tokenSpacing holds the
                ' x offset; both restart for every row. The marker token does not advance
                ' ofs_item, so the k-th data token uses m_PrintAttr(k-1).
                ofs_item = 1
                tokenSpacing = 0
                ' this line type is tab separeted'
                Do
                    ' Splits off the text before the next tab. The last token is taken whole, and
                    ' an empty remainder ends the row.
                    If InStr(buff, sepstr) > 0 Then
                        WordFindIn = Microsoft.VisualBasic.Left(buff, InStr(buff, sepstr) - 1)
                        buff = Mid(buff, InStr(buff, sepstr) + 1)
                    Else
                        If buff = "" Then   '@Check for next data .
                            Exit Do
                        Else
                            WordFindIn = buff
                            buff = ""
                        End If
                    End If

                    '@ ===============================================
                    '@ WordFindIn= Findfirstdata
                    '@ ===============================================
                    If WordFindIn = "_CAL" Or WordFindIn = "_TEST" Then
                        '@ (Difference of Log-type) .
                        If WordFindIn <> PrintText Then
                            ' When the marker changes, prtColumnName draws the localized section
                            ' name and its column headings, and advances line_num by 3 through its
                            ' ByRef argument.
                            PrintText = WordFindIn
                            '@ DEFAULT_LOG_TYPE
                            If PrintText = "_CAL" Then
                                WordFindIn = g_ClsAppMessage.GetMessage("String512")   '@ Calibration
                                prtColumnName(m_LogColName, line_num, WordFindIn, ofs, e, sepstr) 'Display Column Name
                            Else
                                WordFindIn = g_ClsAppMessage.GetMessage("String511")    '@ Test
                                prtColumnName(m_LogColNameTest, line_num, WordFindIn, ofs, e, sepstr) 'Display Column Name for test
                            End If
                        End If
                    Else
                        ' Each cell is clipped to a rectangle as wide as its m_PrintAttr width
                        ' plus ofs, which is 0 here, and aligned by that column's StringFormat.
                        ' The next cell starts where this one ends.
                        posY = e.MarginBounds.Top + line_num * line_height

                        e.Graphics.DrawString(WordFindIn, fnt_CalTest, brush, New RectangleF(e.MarginBounds.Left + tokenSpacing, posY, _
                                              m_PrintAttr(ofs_item - 1).Width + ofs, fnt_CalTest.GetHeight(e.Graphics)), _
                                              m_PrintAttr(ofs_item - 1).StrFormat)
                        tokenSpacing = CInt(tokenSpacing + (m_PrintAttr(ofs_item - 1).Width + ofs))

                        ofs_item = ofs_item + 1
                    End If
                Loop
                line_num = line_num + 1
            End While

            'Select the next page
            m_CountPage = m_CountPage + 1

            'Check for more pages to print
            If m_SRforPrint.Peek > -1 Then
                ' More pages follow while Peek still finds a character after this page's last row.
                e.HasMorePages = True
            Else
                e.HasMorePages = False
            End If

            ' Only objects created in this handler are disposed; m_fntCalTest stays with the form.
            fntTitle.Dispose()
            fntDate.Dispose()
            brush.Dispose()
            penLine1.Dispose()
            penLine2.Dispose()

        Catch ex As Exception
            ' A drawing error is logged and shown as Message000, and the exception path never sets
            ' HasMorePages.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            Dim MSG As String = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(MSG, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Draws a section heading over three body rows. It advances cnt_r by 1 and writes TyepStr on
    ''' that row, then writes the tab-separated column names one font height below it, using the
    ''' same m_PrintAttr widths as the data cells. It then advances cnt_r by 2 more and rules a line
    ''' two font heights below the label row. Because cnt_r is ByRef, the caller's line_num moves by
    ''' 3 in total.
    ''' </summary>
    Private Sub prtColumnName(ByVal line As String, ByRef cnt_r As Integer, ByVal TyepStr As String, ByVal ofs As Short, _
                        ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal sep As String)
        Dim fnt_CalTest As Font
        Dim brush As SolidBrush
        Dim penLine1 As Pen
        Dim posY As Integer
        Dim ofs_item As Integer
        Dim self As String
        Dim fntCalHead As Font

        fnt_CalTest = m_fntCalTest
        brush = New SolidBrush(Color.Black)
        penLine1 = New Pen(Color.Black, 1)

        fntCalHead = New Font(System.Windows.Forms.SystemInformation.MenuFont.Name, CSngComma(3.75), FontStyle.Regular)

        ' the height of line in print'
        Dim line_height As Integer
        line_height = CInt(fnt_CalTest.GetHeight(e.Graphics) + 2)

        Dim FmtLeft As StringFormat
        Dim FmtRight As StringFormat
        Dim FmtCenter As StringFormat

        FmtLeft = New StringFormat
        FmtLeft.Alignment = StringAlignment.Near
        FmtRight = New StringFormat
        FmtRight.Alignment = StringAlignment.Far
        FmtCenter = New StringFormat
        FmtCenter.Alignment = StringAlignment.Center

        cnt_r = cnt_r + 1
        posY = e.MarginBounds.Top + cnt_r * line_height

        'Draw log type
        e.Graphics.DrawString(TyepStr, fnt_CalTest, brush, e.MarginBounds.Left, posY, FmtLeft)

        Dim ofsline As Single
        ofsline = 0
        ofs_item = 1
        Dim posX As Integer
        posX = 0
        Do
            ' Uses the same tab splitting as the body rows. Each name takes the next m_PrintAttr
            ' entry, so the headings line up with their data columns.
            If InStr(line, sep) > 0 Then
                self = Microsoft.VisualBasic.Left(line, InStr(line, sep) - 1)
                line = Mid(line, InStr(line, sep) + 1)
            Else
                If line = "" Then   '@Check for next data .
                    Exit Do
                Else
                    self = line
                    line = ""
                End If
            End If

            'Add space between label and value '
            e.Graphics.DrawString(self, fnt_CalTest, brush, New RectangleF(e.MarginBounds.Left + posX, posY + fnt_CalTest.GetHeight(e.Graphics) + ofsline, _
                                  m_PrintAttr(ofs_item - 1).Width + ofs, fnt_CalTest.GetHeight(e.Graphics)), m_PrintAttr(ofs_item - 1).StrFormat)

            posX = CInt(posX + (m_PrintAttr(ofs_item - 1).Width + ofs))
            ofs_item = ofs_item + 1
        Loop

        cnt_r = cnt_r + 2
        posY = CInt(posY + fnt_CalTest.GetHeight(e.Graphics) * 2)
        e.Graphics.DrawLine(penLine1, e.MarginBounds.Left, posY, e.MarginBounds.Right, posY)

        brush.Dispose()
        penLine1.Dispose()
        fntCalHead.Dispose()

    End Sub
#End Region

#Region "Save setting"

    ''' <summary>
    ''' Saves four frmLog options from g_Setting into M_RIGHTUSE as an upsert: each UPDATE is tried
    ''' first, and an INSERT adds the OBJECT row when the update reports 0. All four run in one
    ''' transaction that is rolled back on any error, which is only logged. Finally disconnects only
    ''' if the connection object was created; an error while creating it is not caught here.
    ''' </summary>
    Private Sub WriteCurrentValue()
        Cursor.Current = Cursors.WaitCursor
        Dim Db As OleDbCon = Nothing
        Dim ret As Short

        Try
            Db = New OleDbCon(g_SysDataLocation, "<db-password>", 1000, 10)
            Db.BeginTrans()

            Try
                Dim Sql As String

                Sql = "UPDATE M_RIGHTUSE"
                Sql &= " SET"
                Sql &= " ADMIN = " & Db.Val2SqlStr(CInt(g_Setting.frmLog_chkSerialNo))
                Sql &= " WHERE OBJECT = 'frmLog_chkSerialNo'"
                ret = Db.ExecuteSql(Sql)
                ' The return value of ExecuteSql decides the insert: 0 leads to inserting the row
                ' for this OBJECT.
                If ret = 0 Then
                    Sql = "INSERT INTO M_RIGHTUSE"
                    Sql &= " ([OBJECT], ADMIN)"
                    Sql &= " VALUES"
                    Sql &= " ('frmLog_chkSerialNo', " & Db.Val2SqlStr(CInt(g_Setting.frmLog_chkSerialNo)) & ")"
                    Db.ExecuteSql(Sql)
                End If

                Sql = "UPDATE M_RIGHTUSE"
                Sql &= " SET"
                Sql &= " ADMIN = " & Db.Val2SqlStr(CInt(g_Setting.frmLog_chkStationID))
                Sql &= " WHERE OBJECT = 'frmLog_chkStationID'"
                ret = Db.ExecuteSql(Sql)
                If ret = 0 Then
                    Sql = "INSERT INTO M_RIGHTUSE"
                    Sql &= " ([OBJECT], ADMIN)"
                    Sql &= " VALUES"
                    Sql &= " ('frmLog_chkStationID', " & Db.Val2SqlStr(CInt(g_Setting.frmLog_chkStationID)) & ")"
                    Db.ExecuteSql(Sql)
                End If

                Sql = "UPDATE M_RIGHTUSE"
                Sql &= " SET"
                Sql &= " ADMIN = " & Db.Val2SqlStr(CInt(g_Setting.frmLog_chkUserID))
                Sql &= " WHERE OBJECT = 'frmLog_chkUserID'"
                ret = Db.ExecuteSql(Sql)
                If ret = 0 Then
                    Sql = "INSERT INTO M_RIGHTUSE"
                    Sql &= " ([OBJECT], ADMIN)"
                    Sql &= " VALUES"
                    Sql &= " ('frmLog_chkUserID', " & Db.Val2SqlStr(CInt(g_Setting.frmLog_chkUserID)) & ")"
                    Db.ExecuteSql(Sql)
                End If

                Sql = "UPDATE M_RIGHTUSE"
                Sql &= " SET"
                Sql &= " ADMIN = " & Db.Val2SqlStr(CInt(g_Setting.frmLog_rdbType))
                Sql &= " WHERE OBJECT = 'frmLog_rdbType'"
                ret = Db.ExecuteSql(Sql)
                If ret = 0 Then
                    Sql = "INSERT INTO M_RIGHTUSE"
                    Sql &= " ([OBJECT], ADMIN)"
                    Sql &= " VALUES"
                    Sql &= " ('frmLog_rdbType', " & Db.Val2SqlStr(CInt(g_Setting.frmLog_rdbType)) & ")"
                    Db.ExecuteSql(Sql)
                End If

                ' The commit happens only after all four upserts have succeeded.
                Db.CommitTrans()
            Catch ex As Exception
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
                Db.RollbackTrans()
            End Try
        Finally
            If Not Db Is Nothing Then
                Db.Disconnect()
            End If
        End Try
    End Sub

#End Region

#Region "Menu event"

    ''' <summary>
    ''' The delete item is enabled only when the right-clicked node is the selected node, the main
    ''' form is in STANDBY or POLLING_STOPPED with no device downloading, and neither the selected
    ''' node nor its parent carries image LVM_HISTORY_LOGNO_COL. Root nodes qualify.
    ''' </summary>
    Private Sub mnuTree_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTree.Popup
        If Not m_lastSelectedTree Is m_lastClickTreeNode Then
            mniDeleteTree.Enabled = False
            Exit Sub
        End If

        If g_MainForm.Status <> frmMain.EnumStatus.STANDBY And _
           g_MainForm.Status <> frmMain.EnumStatus.POLLING_STOPPED Then
            mniDeleteTree.Enabled = False
        ElseIf g_MainForm.checkStatus(BaseDevice.EnumStatus.Download) Then
            mniDeleteTree.Enabled = False
        Else
            If tvwHistory.SelectedNode Is Nothing Then
                mniDeleteTree.Enabled = False
            ElseIf tvwHistory.SelectedNode.ImageIndex = LVM_HISTORY_LOGNO_COL Then
                mniDeleteTree.Enabled = False
            Else
                Dim nod As TreeNode = tvwHistory.SelectedNode.Parent
                If nod Is Nothing Then
                    mniDeleteTree.Enabled = True
                ElseIf nod.ImageIndex = LVM_HISTORY_LOGNO_COL Then
                    mniDeleteTree.Enabled = False
                Else
                    mniDeleteTree.Enabled = True
                End If

                'PC3 [Modify]<< 15.Aug.2013
                ' have no log data,doesn't allow to delete the node.
                If tvwHistory.SelectedNode.ImageIndex = 2 And tvwHistory.SelectedNode.Nodes.Count = 1 Then
                    ' An image-2 node whose only child shows the String066 text cannot be deleted.
                    If tvwHistory.SelectedNode.Nodes(0).Text = g_ClsAppMessage.GetMessage("String066") Then 'No data !
                        mniDeleteTree.Enabled = False
                    End If
                End If
                'PC3 [Modify]>> 15.Aug.2013
            End If
        End If
    End Sub

    ''' <summary>
    ''' Pauses polling, repeats the node checks from mnuTree_Popup, asks for the password and then a
    ''' confirmation, and finally calls deleteHistoryTree.
    ''' </summary>
    Private Sub mniDeleteTree_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniDeleteTree.Click

        ' A True return from PollingEnable(False) aborts before the Try, so the Finally that
        ' re-enables polling does not run on this path.
        If g_MainForm.PollingEnable(False) Then
            Exit Sub
        End If

        ' Every Exit Sub inside this Try still passes through the Finally, so once polling has
        ' been paused it is turned back on after any outcome.
        Try
            If tvwHistory.SelectedNode Is Nothing Then
                Exit Sub
            ElseIf tvwHistory.SelectedNode.ImageIndex = LVM_HISTORY_LOGNO_COL Then
                Exit Sub
            Else
                Dim nod As TreeNode = tvwHistory.SelectedNode.Parent
                If Not nod Is Nothing Then
                    If nod.ImageIndex = LVM_HISTORY_LOGNO_COL Then
                        Exit Sub
                    End If
                End If
            End If

            Try
                Dim drs As DialogResult
                Dim frm As New frmPassword
                Dim isAdmin As Boolean

                ' Cancel aborts, Yes sets isAdmin, and any other result clears it. The form is
                ' disposed on both paths.
                drs = frm.ShowDialog()
                If drs = Windows.Forms.DialogResult.Cancel Then
                    frm.Dispose()
                    Exit Sub
                ElseIf drs = Windows.Forms.DialogResult.Yes Then
                    isAdmin = True
                Else
                    isAdmin = False
                End If
                frm.Dispose()

                Dim MSG As String = g_ClsAppMessage.GetMessage("Message014")        ' Do you want to delete?
                If MessageBox.Show(MSG, Application.ProductName, MessageBoxButtons.OKCancel, _
                                MessageBoxIcon.Question) = Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If
                ' Runs only after OK in the Message014 confirmation box.
                deleteHistoryTree()
            Catch ex As Exception
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
                Dim MSG As String = g_ClsAppMessage.GetMessage("Message000")
                MessageBox.Show(MSG, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Finally
            g_MainForm.PollingEnable(True)
        End Try
    End Sub

#End Region

End Class
