' Exports the device list shown in lvwDevice in three ways: printed landscape pages, a file the
' user picks, or tab-separated clipboard text. All three come from the same MemoryStream, which
' MakeDeviceListStream fills with a title line, a column-name line and one line per listed device.
' For printing, btnPrint_Click keeps a reader over that stream in m_SRforPrint and resets
' m_CountPage to 1. pdcDeviceList_Print then runs once per page: the first call counts the pages,
' and each call reads further rows, using the widths and alignments MakeDeviceListStream stored in
' m_PrintAttr. The remaining members move status, signal, menu, command-button and log updates
' onto the UI thread with Invoke or BeginInvoke before touching controls, and WriteLogList can
' also append each entry to daily log files.
Option Strict On
Option Explicit On

Imports DockingE2.General
Imports DockingE2.Common
Imports System.IO
Imports System.Text
Imports System.Threading


Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region "Print/Save/Copy Button"

	''' <summary>
	''' Asks for confirmation, then prints through a BitmapPrintDocument. The configured printer is
	''' used only if g_ClsOther.ExistPrinter reports it present; otherwise the document keeps the
	''' system default printer.
	''' </summary>
	Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
		   Handles btnPrint.Click

		Dim pdcDeviceList As Drawing.Printing.PrintDocument
		Dim prnName As String
		Dim msDeviceList As MemoryStream

		Try
			Dim msgStr As String = g_ClsAppMessage.GetMessage("Message037")
			If MessageBox.Show(msgStr, Application.ProductName, _
						  MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.Cancel Then
				Return
			End If

			If g_ClsOther.ExistPrinter(g_Setting.Printer) Then
				prnName = g_Setting.Printer
			Else
				prnName = ""
			End If

			' The stream is tab-separated because pdcDeviceList_Print splits each line on vbTab.
			' Building it also fills m_PrintAttr, which the print handler reads.
			msDeviceList = MakeDeviceListStream("" & vbTab)
			' The reader is kept in a field because it is consumed across several PrintPage calls,
			' not in this method.
			m_SRforPrint = New StreamReader(msDeviceList)

			pdcDeviceList = New BitmapPrintDocument()
			If prnName <> "" Then
				pdcDeviceList.PrinterSettings.PrinterName = prnName
			End If
			' Margins are in hundredths of an inch, so the bottom margin of 80 is 0.8 inch. The
			' print handler derives its rows per page from the resulting MarginBounds height.
			pdcDeviceList.DefaultPageSettings.Margins.Left = 10
			pdcDeviceList.DefaultPageSettings.Margins.Right = 40
			pdcDeviceList.DefaultPageSettings.Margins.Top = 40
			pdcDeviceList.DefaultPageSettings.Margins.Bottom = 80
			pdcDeviceList.DefaultPageSettings.Landscape = True
			' Setting m_CountPage to 1 makes the first PrintPage call pre-scan the stream for the
			' page total and read the header lines.
			m_CountPage = 1
			pdcDeviceList.DocumentName = Application.ProductName
			AddHandler pdcDeviceList.PrintPage, AddressOf pdcDeviceList_Print
			Try
				' A Win32Exception from Print is caught here and shows no message; any other
				' exception reaches the outer handler, which logs it and shows an error.
				pdcDeviceList.Print()
			Catch exCom As System.ComponentModel.Win32Exception
			End Try
		Catch ex As Exception
			g_AppLog.WriteLine(AppLog.EnumLogMode.Release, ex.Message & vbNewLine & ex.StackTrace)
			Dim msgStr As String = g_ClsAppMessage.GetMessage("Message000")
			MessageBox.Show(msgStr, Application.ProductName, _
						   MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try

	End Sub

	''' <summary>
	''' Writes the device list to a file the user picks, using the form's separator field between
	''' fields. FileMode.Create truncates an existing file, and OverwritePrompt asks the user before
	''' that happens.
	''' </summary>
	Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
		   Handles btnSave.Click

		Try

			Using sdlgCsv As New SaveFileDialog()
			Dim msDeviceList As MemoryStream
			Dim srStream As StreamReader
			Dim fsCsv As FileStream
			Dim stmCsv As StreamWriter
			Dim strDeviceList As String
			sdlgCsv.FileName = "Sample.csv"
			sdlgCsv.OverwritePrompt = True
			sdlgCsv.Filter = "Text files (*.csv)|*.csv|All files (*.*)|*.*"
			If sdlgCsv.ShowDialog = DialogResult.Cancel Then
				Return
			End If

			msDeviceList = MakeDeviceListStream(separator)
			srStream = New StreamReader(msDeviceList)
			' The whole list is read into one string; closing the reader also closes the memory
			' stream it wraps.
			strDeviceList = srStream.ReadToEnd()
			srStream.Close()

			fsCsv = New FileStream(sdlgCsv.FileName, FileMode.Create)
			' Encoding.Default is the system's ANSI code page, so the file is written in that
			' encoding rather than UTF-8.
			stmCsv = New StreamWriter(fsCsv, Encoding.Default)
			stmCsv.Write(strDeviceList)
			stmCsv.Close()
			End Using

		Catch ex As Exception
			g_AppLog.WriteLine(AppLog.EnumLogMode.Release, ex.Message & vbNewLine & ex.StackTrace)
			Dim msgStr As String = g_ClsAppMessage.GetMessage("Message000")
			MessageBox.Show(msgStr, Application.ProductName, _
						   MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try

	End Sub

	''' <summary>
	''' Passing True to SetDataObject keeps the tab-separated text on the clipboard after the
	''' application exits.
	''' </summary>
	Private Sub btnClipBoard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
		   Handles btnClipBoard.Click

		Try

			Dim msDeviceList As MemoryStream
			Dim srStream As StreamReader
			Dim strDeviceList As String
			msDeviceList = MakeDeviceListStream(vbTab)
			srStream = New StreamReader(msDeviceList)
			strDeviceList = srStream.ReadToEnd()
			srStream.Close()
			Clipboard.SetDataObject(strDeviceList, True)

		Catch ex As Exception
			g_AppLog.WriteLine(AppLog.EnumLogMode.Release, ex.Message & vbNewLine & ex.StackTrace)
			Dim msgStr As String = g_ClsAppMessage.GetMessage("Message000")
			MessageBox.Show(msgStr, Application.ProductName, _
						   MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try

	End Sub

	''' <summary>
	''' Returns a stream positioned at its start, holding a title message line, a column-name line
	''' and one row per list item that passes isNotSDM. Fields are joined by sep and each line ends
	''' in vbNewLine. It also replaces m_PrintAttr, so it must run before any printing.
	''' </summary>
	Private Function MakeDeviceListStream(ByVal sep As String) As MemoryStream

		Dim stfLeft As New StringFormat()
		stfLeft.Alignment = StringAlignment.Near
		Dim stfRight As New StringFormat()
		stfRight.Alignment = StringAlignment.Far

		' The check box is cleared while the list is read and set back afterward only if it was
		' checked, so an unchecked box is left as it was.
		Dim connectedDevice As Boolean = chkConnectedDevice.Checked
		chkConnectedDevice.Checked = False

		Dim msDeviceList As New MemoryStream()
		Dim stmDeviceList As New StreamWriter(msDeviceList)

		Dim msgText As String = g_ClsAppMessage.GetMessage("String191")
		stmDeviceList.Write(msgText)
		stmDeviceList.Write(vbNewLine)

		' ReDim with 7 gives eight elements, indices 0 to 7, one per exported column in the order
		' written below.
		ReDim m_PrintAttr(7)

		With lvwDevice.Columns
			' Columns are found by their header objects, so the output keeps this fixed order even
			' if the list view's columns are shown in another order.
			stmDeviceList.Write(.Item(.IndexOf(chdSerialNo)).Text)
			stmDeviceList.Write(sep)
			stmDeviceList.Write(.Item(.IndexOf(chdModel)).Text)
			stmDeviceList.Write(sep)
			stmDeviceList.Write(.Item(.IndexOf(chdStationID)).Text)
			stmDeviceList.Write(sep)
			stmDeviceList.Write(.Item(.IndexOf(chdUserID)).Text)
			stmDeviceList.Write(sep)
			stmDeviceList.Write(.Item(.IndexOf(chdNextTestDate)).Text)
			stmDeviceList.Write(sep)
			stmDeviceList.Write(.Item(.IndexOf(chdNextCalDate)).Text)
			stmDeviceList.Write(sep)
			stmDeviceList.Write(.Item(.IndexOf(chdCalInterval)).Text)
			stmDeviceList.Write(sep)
			stmDeviceList.Write(.Item(.IndexOf(chdSamInterval)).Text)
			stmDeviceList.Write(vbNewLine)

			' Print widths are 90 percent of the on-screen widths; for example, a 120-pixel column
			' gives a width of 108.
			Const COL_MARGIN As Single = 0.9F
			m_PrintAttr(0).Width = .Item(.IndexOf(chdSerialNo)).Width * COL_MARGIN
			m_PrintAttr(1).Width = .Item(.IndexOf(chdModel)).Width * COL_MARGIN
			m_PrintAttr(2).Width = .Item(.IndexOf(chdStationID)).Width * COL_MARGIN
			m_PrintAttr(3).Width = .Item(.IndexOf(chdUserID)).Width * COL_MARGIN
			m_PrintAttr(4).Width = .Item(.IndexOf(chdNextTestDate)).Width * COL_MARGIN
			m_PrintAttr(5).Width = .Item(.IndexOf(chdNextCalDate)).Width * COL_MARGIN
			m_PrintAttr(6).Width = .Item(.IndexOf(chdCalInterval)).Width * COL_MARGIN
			m_PrintAttr(7).Width = .Item(.IndexOf(chdSamInterval)).Width * COL_MARGIN
			m_PrintAttr(0).StrFormat = stfLeft
			m_PrintAttr(1).StrFormat = stfLeft
			m_PrintAttr(2).StrFormat = stfLeft
			m_PrintAttr(3).StrFormat = stfLeft
			m_PrintAttr(4).StrFormat = stfLeft
			m_PrintAttr(5).StrFormat = stfLeft
			m_PrintAttr(6).StrFormat = stfRight
			m_PrintAttr(7).StrFormat = stfRight
		End With

		For Each lviItem As ListViewItem In lvwDevice.Items
			With lvwDevice.Columns
				' Rows whose model text exactly matches one of the strings excluded by isNotSDM
				' are left out of all three outputs.
				If isNotSDM(lviItem.SubItems.Item(.IndexOf(chdModel)).Text) Then
					stmDeviceList.Write(lviItem.SubItems.Item(.IndexOf(chdSerialNo)).Text)
					stmDeviceList.Write(sep)
					stmDeviceList.Write(lviItem.SubItems.Item(.IndexOf(chdModel)).Text)
					stmDeviceList.Write(sep)
					stmDeviceList.Write(lviItem.SubItems.Item(.IndexOf(chdStationID)).Text)
					stmDeviceList.Write(sep)
					stmDeviceList.Write(lviItem.SubItems.Item(.IndexOf(chdUserID)).Text)
					stmDeviceList.Write(sep)
					stmDeviceList.Write(lviItem.SubItems.Item(.IndexOf(chdNextTestDate)).Text)
					stmDeviceList.Write(sep)
					stmDeviceList.Write(lviItem.SubItems.Item(.IndexOf(chdNextCalDate)).Text)
					stmDeviceList.Write(sep)
					stmDeviceList.Write(lviItem.SubItems.Item(.IndexOf(chdCalInterval)).Text)
					stmDeviceList.Write(sep)
					stmDeviceList.Write(lviItem.SubItems.Item(.IndexOf(chdSamInterval)).Text)
					stmDeviceList.Write(vbNewLine)
				End If
			End With
		Next
		' Flush moves the writer's buffered text into the memory stream. The writer is not closed,
		' because that would also close the stream returned to the caller.
		stmDeviceList.Flush()

		msDeviceList.Seek(0, SeekOrigin.Begin)

		If connectedDevice Then
			chkConnectedDevice.Checked = connectedDevice
		End If

		Return msDeviceList

	End Function

	''' <summary>
	''' Returns False only for an exact match with one of the six listed model strings, and True for
	''' anything else, including an empty string.
	''' </summary>
	Private Function isNotSDM(ByVal txt As String) As Boolean

		Select Case txt
			Case "SDM-Force", "SDM-04", "SDM-GW3", "SDM-6100", "SDM-9000", "SDM-EAGLE3"
				Return False
			Case Else
				Return True
		End Select
	End Function

	''' <summary>
	''' Runs once per page while HasMorePages is True and lays the page out in rows of height
	''' intSpace. Row 0 holds the title and date, row 1 the page number, and row 3 the column names,
	''' followed by a rule. Data fills rows 5 up to intMaxRecord - 1.
	''' </summary>
	Private Sub pdcDeviceList_Print(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

		Try
			Dim fontRes As New Font(SystemInformation.MenuFont.Name, 14, FontStyle.Bold)
			Dim fontTitle As New Font(SystemInformation.MenuFont.Name, 11, FontStyle.Bold)
			Dim fontListView As Font = New Font(Me.Font.Name, 9, FontStyle.Regular)
			Dim blackBrush As New SolidBrush(Color.Black)
			Dim pen = New Pen(Color.Black, 1)
			Dim pen2 = New Pen(Color.Black, 2)
			Dim pen05 = New Pen(Color.Black, 0.5F)

			Const DLM As String = vbTab
			Const HDR_MODE As Integer = 2

			Dim stfLeft As New StringFormat()
			stfLeft.Alignment = StringAlignment.Near
			Dim stfRight As New StringFormat()
			stfRight.Alignment = StringAlignment.Far

			' Row pitch is the font height scaled by 10/9, plus 2; a height of 14.2 gives 15.8 + 2
			' = 17.8, which CInt rounds to 18.
			Dim intSpace As Integer = CInt(fontListView.GetHeight(e.Graphics) / 9 * 10 + 2)
			' Rows per page: a 730-unit margin height divided by 18 is 40.6, which CInt rounds to
			' 41.
			Dim intMaxRecord As Integer = CInt(e.MarginBounds.Height / intSpace)
			Dim intSkip As Integer = 0
			' Half the font height is added to every column width, both for the cell rectangle and
			' for the x step to the next column.
			Dim shtLeftRightLineMargin As Short = CShort(fontListView.Height / 2)

			If m_CountPage = 1 Then

				Dim strRecord As String
				strRecord = m_SRforPrint.ReadLine()	'ヘッダ読み捨て
				strRecord = m_SRforPrint.ReadLine()	'ヘッダ読み捨て
				m_TotalPage = 1
				Dim intCountRecord As Integer = 0
				Dim intCountSkip As Integer = 0
				' Each page reserves HDR_MODE + 1 = 3 rows for the title and page number, plus 2
				' for the column names and the rule.
				intCountSkip += HDR_MODE + 1
				intCountSkip += 2
				Dim intRecord As Integer = intCountSkip
				Do
					strRecord = m_SRforPrint.ReadLine()
					If strRecord Is Nothing Then
						Exit Do
					Else
						intCountRecord += 1
					End If
					intRecord += 1
					If intRecord > intMaxRecord - 1 And m_SRforPrint.Peek() > -1 Then
						intCountSkip += HDR_MODE + 1
						intCountSkip += 2
						intRecord = 5
						m_TotalPage += 1
					End If
				Loop
				' This replaces the page count from the loop with a ceiling of all rows over rows
				' per page. For example, 50 rows plus 10 header rows over 41 gives 1.46, so 2
				' pages.
				m_TotalPage = CInt(-Int(-((intCountRecord + intCountSkip) / intMaxRecord)))
				' Rewinding the base stream works because the reader has already read to the end,
				' leaving its buffer empty. The next ReadLine therefore refills from position 0
				' and returns the title line again.
				m_SRforPrint.BaseStream.Seek(0, SeekOrigin.Begin)
				m_HeaderTitle = m_SRforPrint.ReadLine()
				' The timestamp is captured once, so every page shows the same print time.
				m_HeaderDateTime = Format(Now, "G")
			End If

			' intSkip is still 0 here, so the title row sits at the top margin.
			Dim intY As Integer = e.MarginBounds.Top + intSkip * intSpace
			e.Graphics.DrawString(m_HeaderTitle, fontRes, blackBrush, e.MarginBounds.Left, intY, stfLeft)
			e.Graphics.DrawString(m_HeaderDateTime, fontTitle, blackBrush, e.MarginBounds.Right, intY, _
				   stfRight)
			intSkip += 1

			intY = e.MarginBounds.Top + intSkip * intSpace
			e.Graphics.DrawString(CStr(m_CountPage) & " / " & CStr(m_TotalPage), fontTitle, blackBrush, _
				   e.MarginBounds.Right, intY, stfRight)
			' Skipping two rows leaves row 2 blank, so the column names go on row 3.
			intSkip += 2

			If m_CountPage = 1 Then
				' On the first page the reader is now just past the title, so this reads the
				' column-name line; later pages reuse the stored text.
				m_LogColName = m_SRforPrint.ReadLine()
			End If
			Dim tmpLeft As String
			Dim strLeft As String
			tmpLeft = m_LogColName
			intY = e.MarginBounds.Top + intSkip * intSpace

			Dim cntCol As Integer = 1
			Dim intSubX As Integer = 0

			' Splits the line at each tab and draws each field in the next column's rectangle,
			' using index cntCol - 1 into m_PrintAttr. An empty field in the middle still advances
			' a column, but the loop stops once the remainder is empty, so a trailing empty field
			' draws nothing.
			Do
				If InStr(tmpLeft, DLM, CompareMethod.Binary) > 0 Then
					strLeft = Strings.Left(tmpLeft, InStr(tmpLeft, DLM, CompareMethod.Binary) - 1)
					tmpLeft = Mid(tmpLeft, InStr(tmpLeft, DLM, CompareMethod.Binary) + 1)
				Else
					If tmpLeft = "" Then
						Exit Do
					Else
						strLeft = tmpLeft
						tmpLeft = ""
					End If
				End If

				e.Graphics.DrawString(strLeft, fontListView, blackBrush, _
					   New RectangleF(e.MarginBounds.Left + intSubX, intY, _
					   m_PrintAttr(cntCol - 1).Width + shtLeftRightLineMargin, _
					   fontListView.GetHeight(e.Graphics)), m_PrintAttr(cntCol - 1).StrFormat)
				intSubX = CInt(intSubX + (m_PrintAttr(cntCol - 1).Width + shtLeftRightLineMargin))

				cntCol += 1
			Loop
			' These two rows cover the column names and the rule, so data starts at row 5, which
			' matches intRecord = 5 in the first-page count.
			intSkip += 1
			intSkip += 1

			' The rule sits one title-font height below the column names, not one row pitch.
			intY = CInt(intY + fontRes.GetHeight(e.Graphics))
			e.Graphics.DrawLine(pen, e.MarginBounds.Left, intY, e.MarginBounds.Right, intY)

			' Data continues from wherever the reader stopped on the previous page, so pages
			' depend on being printed in order from the same reader.
			Do While intSkip < intMaxRecord
				tmpLeft = m_SRforPrint.ReadLine()
				' Nothing marks the end of the data, and tmpLeft stays Nothing, which the
				' HasMorePages test below depends on.
				If tmpLeft Is Nothing Then
					Exit Do
				End If

				intY = e.MarginBounds.Top + intSkip * intSpace

				cntCol = 1
				intSubX = 0

				Do
					If InStr(tmpLeft, DLM, CompareMethod.Binary) > 0 Then
						strLeft = Strings.Left(tmpLeft, InStr(tmpLeft, DLM, CompareMethod.Binary) - 1)
						tmpLeft = Mid$(tmpLeft, InStr(tmpLeft, DLM, CompareMethod.Binary) + 1)
					Else
						If tmpLeft = "" Then
							Exit Do
						Else
							strLeft = tmpLeft
							tmpLeft = ""
						End If
					End If

					e.Graphics.DrawString(strLeft, fontListView, blackBrush, _
						   New RectangleF(e.MarginBounds.Left + intSubX, intY, _
						   m_PrintAttr(cntCol - 1).Width + shtLeftRightLineMargin, _
						   fontListView.GetHeight(e.Graphics)), m_PrintAttr(cntCol - 1).StrFormat)
					intSubX = CInt(intSubX + (m_PrintAttr(cntCol - 1).Width + shtLeftRightLineMargin))

					cntCol += 1
				Loop
				intSkip += 1
			Loop

			m_CountPage += 1
			' After a row is drawn, tmpLeft is "" rather than Nothing. So another page is
			' requested only when this page filled up and Peek shows unread characters; reaching
			' the end of the data ends the job.
			If Not tmpLeft Is Nothing And m_SRforPrint.Peek() > -1 Then
				e.HasMorePages = True
			Else
				e.HasMorePages = False
			End If

			fontRes.Dispose()
			fontTitle.Dispose()
			fontListView.Dispose()
			blackBrush.Dispose()
			pen.Dispose()
			pen2.Dispose()
			pen05.Dispose()
			stfLeft.Dispose()
			stfRight.Dispose()

		Catch ex As Exception
			g_AppLog.WriteLine(AppLog.EnumLogMode.Release, ex.Message & vbNewLine & ex.StackTrace)
			Dim msgStr As String = g_ClsAppMessage.GetMessage("Message000")
			MessageBox.Show(msgStr, Application.ProductName, _
						   MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try

	End Sub

#End Region

#Region "Public Property"

    ''' <summary>
    ''' Invoke blocks the caller until the UI thread has applied the value.
    ''' </summary>
    Public WriteOnly Property SetPortSignal() As Boolean
        Set(ByVal Value As Boolean)
            If Me.InvokeRequired Then
                Me.Invoke(New DelegateBoolean(AddressOf SetPortSignal_), New Object() {Value})
            Else
                SetPortSignal_(Value)
            End If
        End Set
    End Property
    Private Sub SetPortSignal_(ByVal isOn As Boolean)
        If isOn Then
            sigPort.d = Signal.EnumSignal.Green
        Else
            sigPort.d = Signal.EnumSignal.Off
        End If
    End Sub

	''' <summary>
	''' The setter logs the new value at log mode 2, which WriteLogList drops when
	''' g_Setting.LogListMode is 1.
	''' </summary>
	Public Property EnableComCheck() As Boolean
		Get
			Return m_EnableComCheck
		End Get
		Set(ByVal Value As Boolean)
			m_EnableComCheck = Value
			WriteLogList(2, "EnableComCheck = " & m_EnableComCheck)
		End Set
	End Property

	Public Property Status() As EnumStatus
		Get
			Return m_Status
		End Get
		Set(ByVal Value As EnumStatus)
			m_Status = Value
			Dim msgStr As String
			Select Case m_Status
				Case EnumStatus.STANDBY
                    msgStr = g_ClsAppMessage.GetMessage("Message101")
                Case EnumStatus.CALIBRATION
                    msgStr = g_ClsAppMessage.GetMessage("Message648")
                Case EnumStatus.AUTOCAL
                    msgStr = g_ClsAppMessage.GetMessage("Message103")
                Case EnumStatus.BUMPTEST
                    msgStr = g_ClsAppMessage.GetMessage("Message104")
                ' Any other value, including the EnumStatus.CANCEL that StopThread_ sets, shows
                ' the standby message and is stored as STANDBY, so the getter never returns
                ' CANCEL.
                Case Else
                    msgStr = g_ClsAppMessage.GetMessage("Message101")
                    m_Status = EnumStatus.STANDBY
            End Select
            ' The status label is updated on the UI thread through a synchronous Invoke.
            If Me.InvokeRequired Then
                Me.Invoke(New DelegateStr(AddressOf SetStatus_), New Object() {msgStr})
            Else
                SetStatus_(msgStr)
            End If

        End Set
	End Property

#End Region

#Region "Grobal Status"

	Private Sub SetStatus_(ByVal msgStr As String)
		lblStatus.Text = msgStr
	End Sub

	''' <summary>
	''' Enables or disables btnConfig and btnCylinders together, on the UI thread.
	''' </summary>
	Public Sub EnableMenu(ByVal isEnable As Boolean)
		If Me.InvokeRequired Then
			Me.Invoke(New DelegateBoolean(AddressOf EnableMenu_), New Object() {isEnable})
		Else
			EnableMenu_(isEnable)
		End If
	End Sub
	Private Sub EnableMenu_(ByVal isEnable As Boolean)
		If isEnable Then
		Else
		End If
		btnConfig.Enabled = isEnable
        btnCylinders.Enabled = isEnable
    End Sub

#End Region

#Region "Add list log"

    ''' <summary>
    ''' Adds a timestamped, indented line to lstLog and, if enabled, appends it to log files.
    ''' Indentation is (logMode - 1) * 2 spaces, so mode 1 gets none and mode 3 gets four. A logMode
    ''' of 0 or less gives a negative width, so PadRight throws and the Catch drops the entry.
    ''' </summary>
    Public Sub WriteLogList(ByVal logMode As Short, ByVal logText As String)
        ' All callers lock the same literal, so calls from different threads run one at a time and
        ' their file appends do not interleave.
        SyncLock ("WriteLogList")
            Try
                If logMode = 2 And g_Setting.LogListMode = 1 Then
                    Return
                End If

                Dim dateStr As String = Format(Now, "G")
                Dim userStr As String = ""

                Dim listStr As String = dateStr & " " & "".PadRight((logMode - 1) * 2) & logText
                ' BeginInvoke queues the list update without waiting, so a caller holding the lock
                ' never waits on the UI thread. It does need the form's window handle to exist.
                Me.BeginInvoke(New DelegateStr(AddressOf WriteLogList_), New Object() {listStr})

                If g_Setting.LogListSaveFile Then
                    ' Format "s" gives a sortable date-time whose first ten characters are the
                    ' date. Removing the hyphens leaves eight digits, year-month-day, so there is
                    ' one file per day; FileMode.Append creates the file if it is missing.
                    Dim filName As String = StartupDirectory & "\log\SDM-PC3" & Format(Now, "s").Substring(0, 10).Replace("-", "") & ".log"
                    Dim fsLog As FileStream = New FileStream(filName, FileMode.Append)
                    Dim stmLog As StreamWriter = New StreamWriter(fsLog, Encoding.Default)
                    stmLog.WriteLine(listStr)
                    stmLog.Close()

                    ' When g_check is set, the bare text, without date or indentation, also goes
                    ' to one command file per cradle. Each file is named from the last segment of
                    ' the cradle's port name plus the same date, and each line is stamped to
                    ' hundredths of a second.
                    If g_check Then
                        Dim i As Integer
                        For i = 0 To g_Cradles.Count - 1
                            filName = StartupDirectory & "\log\SDM-PC3" & IO.Path.GetFileName(g_Cradles(i).PortName) & "Command" & Format(Now, "s").Substring(0, 10).Replace("-", "") & ".log"
                            fsLog = New FileStream(filName, FileMode.Append)
                            stmLog = New StreamWriter(fsLog, Encoding.Default)
                            stmLog.WriteLine(Format(Now, "HH:mm:ss.ff") & " @ " & logText)
                            stmLog.Close()
                        Next
                    End If
                End If
            Catch exThd As Threading.ThreadAbortException
            Catch ex As Exception

            End Try
        End SyncLock
    End Sub
	''' <summary>
	''' Removes only the oldest item per added line, so if LogListRows is lowered the list shrinks
	''' by one item per new entry. BeginUpdate and EndUpdate hold off redrawing until both changes
	''' are done.
	''' </summary>
	Private Sub WriteLogList_(ByVal logText As String)

		lstLog.BeginUpdate()
		Dim xIndex As Integer = lstLog.Items.Add(logText)
		' Selecting the new item scrolls it into view when auto-scroll is on.
		If mniAutoScroll.Checked Then
			lstLog.SelectedIndex = xIndex
		End If
		If lstLog.Items.Count > g_Setting.LogListRows Then
			lstLog.Items.RemoveAt(0)
		End If
		lstLog.EndUpdate()

	End Sub

#End Region

#Region "ThreadCommand"

	Public Sub StopThread()
		If Me.InvokeRequired Then
			Me.Invoke(New DelegateNone(AddressOf StopThread_))
		Else
			StopThread_()
		End If
	End Sub

	''' <summary>
	''' Aborts the command thread only if it exists and has not stopped; Abort raises
	''' ThreadAbortException inside that thread. The command buttons are switched to -1 only when a
	''' thread was actually aborted. The status ends as STANDBY because of how the Status setter
	''' handles CANCEL.
	''' </summary>
	Private Sub StopThread_()

		Dim cancelFlg As Boolean = False
		If Not m_CommandThread Is Nothing AndAlso _
			   m_CommandThread.ThreadState <> Threading.ThreadState.Stopped Then
			m_CommandThread.Abort()
			cancelFlg = True
		End If

        g_LoadTestInterval = (-1)
		pnlCommand.BackColor = SystemColors.Control
		btnCancel.BackColor = SystemColors.Control
		' This runs on the UI thread, so the property calls SetPortSignal_ directly.
		SetPortSignal = False

		If cancelFlg Then
			CommandEnable(-1)
        End If
        Status = EnumStatus.CANCEL
	End Sub

	Friend Sub CommandEnable(ByVal type As Short)
		If Me.InvokeRequired Then
			Me.Invoke(New DelegateShort(AddressOf CommandEnable_), New Object() {type})
		Else
			CommandEnable_(type)
		End If
	End Sub
	''' <summary>
	''' Maps type to the command-button layout: 0 shows the test buttons, each enabled according to
	''' its g_Setting flag; 1 shows only an enabled Cancel; -1 shows the test buttons disabled; -2
	''' shows a disabled Cancel. Any other value changes nothing.
	''' </summary>
	Private Sub CommandEnable_(ByVal type As Short)

		' While g_InAutoProcess is set, a request for 1 becomes -1, so Cancel is not offered.
		If g_InAutoProcess AndAlso _
			   type = 1 Then
			type = -1
		End If

		If type = 0 Then
			btnCancel.Visible = False
			btnBump.Visible = True
            btnCalibration.Visible = True
            btnAlarmCheck.Visible = True
            btnBump.Enabled = g_Setting.CanBumpTest
			btnCalibration.Enabled = g_Setting.CanCalibration
            btnAlarmCheck.Enabled = g_Setting.CanAlarmCheck

		ElseIf type = 1 Then
			btnCancel.Visible = True
			btnCancel.Enabled = True
            btnBump.Visible = False
            btnCalibration.Visible = False
            btnAlarmCheck.Visible = False

		ElseIf type = -1 Then
			btnCancel.Visible = False
			btnBump.Visible = True
            btnCalibration.Visible = True
            btnAlarmCheck.Visible = True
            btnBump.Enabled = False
			btnCalibration.Enabled = False
            btnAlarmCheck.Enabled = False

		ElseIf type = -2 Then
			btnCancel.Visible = True
			btnCancel.Enabled = False
            btnBump.Visible = False
            btnCalibration.Visible = False
            btnAlarmCheck.Visible = False
        End If

	End Sub

	Private Sub StatusButtonText(ByVal type As Short)
		If Me.InvokeRequired Then
			Me.Invoke(New DelegateShort(AddressOf StatusButtonText_), New Object() {type})
		Else
			StatusButtonText_(type)
		End If
	End Sub
	''' <summary>
	''' The temporary frmStatus only supplies the type used to look up an owned status form, and it
	''' is disposed in both branches. Types 1, 2 and 3 pick specific captions, and any other value
	''' gets the default caption.
	''' </summary>
	Private Sub StatusButtonText_(ByVal type As Short)
		Dim frmC As New frmStatus
		Dim frmE As frmStatus = CType(g_ClsOther.GetOwnedFormByType(Me, frmC.GetType()), _
			   frmStatus)
		If frmE Is Nothing = False Then
			frmC.Dispose()
			frmC = Nothing
			Dim btnText As String
			If type = 1 Then
                btnText = g_ClsAppMessage.GetMessage("String100")
            ElseIf type = 2 Then
                btnText = g_ClsAppMessage.GetMessage("String102")
            ElseIf type = 3 Then
                btnText = g_ClsAppMessage.GetMessage("String515")
            Else
                btnText = g_ClsAppMessage.GetMessage("String099")
            End If
			frmE.btnOK.Text = btnText
			' Refresh repaints the new caption at once instead of waiting for the next paint.
			frmE.Refresh()
		Else
			frmC.Dispose()
		End If
	End Sub

	Private Sub CloseResult()
		If Me.InvokeRequired Then
			Me.Invoke(New DelegateNone(AddressOf CloseResult_))
		Else
			CloseResult_()
		End If

	End Sub

	''' <summary>
	''' Closes an open status form by calling its OK click handler directly, with Nothing as sender
	''' and args, so that handler must work without them. If no status form is open, nothing
	''' happens.
	''' </summary>
	Private Sub CloseResult_()
		Dim frmC As New frmStatus
		Dim frmE As frmStatus = CType(g_ClsOther.GetOwnedFormByType(Me, frmC.GetType()), _
			   frmStatus)
		If frmE Is Nothing = False Then
			frmC.Dispose()
			frmC = Nothing
			Dim Sender As Object = Nothing
			Dim e As EventArgs = Nothing
			frmE.btnOK_Click(Sender, e)
		Else
			frmC.Dispose()
		End If
	End Sub

    ''' <summary>
    ''' Moves the result display onto the UI thread; Invoke waits until it has run.
    ''' </summary>
    Private Sub ShowResult(ByVal Value As Short)
        If Me.InvokeRequired Then
            Me.Invoke(New DelegateShort(AddressOf ShowResult_), New Object() {Value})
        Else
            ShowResult_(Value)
        End If
    End Sub

#End Region

End Class
