Imports DockingE2.General

''' <summary>
''' The trend graph of an interval or alarm trend (frmLog, double-click on the record). frmLog sets
''' the Log* properties and copies its header into lhdHeader before Show; on Load the sensors of the
''' LOG_HEAD row (SEQNO = LogID) are read and the trend file written beside the database is drawn:
''' one line per enabled sensor, each scaled to its full scale (0-100 %), in the trend colours of
''' the settings. Marker values (no value, OVER, ...) leave a gap.
''' </summary>
Public Class frmTrend

    ''' <summary>
    ''' Set by frmLog before Show. Of these, LogID picks the LOG_HEAD row, LogModel is the fallback
    ''' model for the file suffix, and the serial number, model and date form the window title.
    ''' </summary>
    Private m_LogType As Integer
    Private m_LogID As Integer
    Private m_LogSerialNo As String
    Private m_LogSamID As String
    Private m_LogModel As String
    Private m_LogSamDate As Date

    Public Property LogType() As Integer
        Get
            Return m_LogType
        End Get
        Set(ByVal value As Integer)
            m_LogType = value
        End Set
    End Property

    Public Property LogID() As Integer
        Get
            Return m_LogID
        End Get
        Set(ByVal value As Integer)
            m_LogID = value
        End Set
    End Property

    Public Property LogSerialNo() As String
        Get
            Return m_LogSerialNo
        End Get
        Set(ByVal value As String)
            m_LogSerialNo = value
        End Set
    End Property

    Public Property LogSamID() As String
        Get
            Return m_LogSamID
        End Get
        Set(ByVal value As String)
            m_LogSamID = value
        End Set
    End Property

    Public Property LogModel() As String
        Get
            Return m_LogModel
        End Get
        Set(ByVal value As String)
            m_LogModel = value
        End Set
    End Property

    Public Property LogSamDate() As Date
        Get
            Return m_LogSamDate
        End Get
        Set(ByVal value As Date)
            m_LogSamDate = value
        End Set
    End Property

    ' Enabled sensor slots (1 to MAX_SENSOR_CNT) of the LOG_HEAD row: slot, name, unit, full scale
    ' and decimals.
    Private m_GasNo As New List(Of Integer)
    ''' <summary>
    ''' The sensor lists run in parallel: position g of each list, and of m_Values, belongs to the
    ''' same enabled slot, which m_GasNo(g) holds.
    ''' </summary>
    Private m_GasName As New List(Of String)
    Private m_GasUnit As New List(Of String)
    Private m_GasFull As New List(Of Single)
    Private m_GasPoint As New List(Of Integer)
    ' Record times and, per kept sensor, the values of the trend file.
    Private m_Dates As New List(Of Date)
    ''' <summary>
    ''' m_Values(g)(r) is sensor g's value at the time m_Dates(r), so every inner list holds exactly
    ''' as many values as m_Dates has entries.
    ''' </summary>
    Private m_Values As New List(Of List(Of Single))
    ' Shown in the graph when there is nothing to draw: the trend file not found, or the error.
    Private m_Message As String = ""

    ''' <summary>
    ''' Any failure in ReadTrend is logged and its text kept in m_Message, so the window still opens
    ''' and Paint shows the message in place of the graph.
    ''' </summary>
    Private Sub frmTrend_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = LogSerialNo & " " & LogModel & " " & CStr(LogSamDate)
        Try
            ReadTrend()
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            m_Message = ex.Message
        End Try
        Cursor.Current = Cursors.Default
        ' Forces a repaint now that the lists are filled.
        picTrend.Invalidate()
    End Sub

    ''' <summary>Reads the sensors of the LOG_HEAD row and the records of its trend file.</summary>
    Private Sub ReadTrend()
        Dim serialNo As String = ""
        Dim folderId As String = ""
        Dim names As String = ""
        ' The row's MODEL replaces this only when it is not null; the model chooses the file
        ' suffix through frmLog.getSuffix.
        Dim model As String = LogModel

        Dim sql As String = "SELECT SERIALNO, FOLDERID, [NAMES], MODEL"
        For i As Integer = 1 To MAX_SENSOR_CNT
            sql &= ", GAS" & i & "NAME, GAS" & i & "UNIT, GAS" & i & "FULL, GAS" & i & "POINT, GAS" & i & "ENABLE"
        Next
        sql &= " FROM LOG_HEAD WHERE SEQNO = ?"

        Dim con As OleDbCon = Nothing
        Try
            con = New OleDbCon(g_Setting.DataLocation, "<db-password>", 1000, 10)
            Dim reader As System.Data.OleDb.OleDbDataReader = con.SelectSql(sql, LogID)
            ' With no matching row the lists stay empty and the file path below is built from
            ' empty names.
            If reader.Read() Then
                serialNo = Trim(g_ClsStringHandler.DBNull2NullStr(reader.GetValue(0)))
                folderId = Trim(g_ClsStringHandler.DBNull2NullStr(reader.GetValue(1)))
                names = g_ClsStringHandler.DBNull2NullStr(reader.GetValue(2))
                If Not reader.IsDBNull(3) Then model = Trim(CStr(reader.GetValue(3)))
                For i As Integer = 1 To MAX_SENSOR_CNT
                    ' Four header columns, then five per slot (name, unit, full, point, enable).
                    ' For slot 3: col = 4 + 2 * 5 = 14, so enable is column 18.
                    Dim col As Integer = 4 + (i - 1) * 5
                    ' A null enable flag counts as disabled.
                    If Not reader.IsDBNull(col + 4) AndAlso CBool(reader.GetValue(col + 4)) Then
                        m_GasNo.Add(i)
                        m_GasName.Add(Trim(g_ClsStringHandler.DBNull2NullStr(reader.GetValue(col))))
                        m_GasUnit.Add(Trim(g_ClsStringHandler.DBNull2NullStr(reader.GetValue(col + 1))))
                        m_GasFull.Add(CSng(g_ClsStringHandler.DBNull2Zero(reader.GetValue(col + 2))))
                        m_GasPoint.Add(CInt(g_ClsStringHandler.DBNull2Zero(reader.GetValue(col + 3))))
                        ' An empty value list is added with each kept sensor so the parallel lists
                        ' keep the same positions.
                        m_Values.Add(New List(Of Single))
                    End If
                Next
            End If
            reader.Close()
        Finally
            If con IsNot Nothing Then con.Disconnect()
        End Try

        ' The trend file is named as the device classes write it.
        Dim path As String = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & _
            ValideName(serialNo) & "\" & g_ClsOther.SwitchRL(folderId) & "\" & ValideName(names) & frmLog.getSuffix(model)
        ' A missing file is not an error: its path becomes the message and only the frame, grid
        ' and legend are drawn.
        If Not System.IO.File.Exists(path) Then
            m_Message = path
            Exit Sub
        End If

        ' The file is opened read-only in shared mode and is closed in the Finally even if a read
        ' throws.
        Dim fno As Integer = FreeFile()
        FileOpen(fno, path, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
        Try
            ' Only whole records are counted: a 1050-byte file with 100-byte records gives 10, and
            ' the last 50 bytes are ignored.
            Dim count As Long = LOF(fno) \ TREND_RECORD_SIZE
            For r As Long = 1 To count
                Dim d As Date
                ' Binary FileGet positions are 1-based, so record r starts at byte (r - 1) *
                ' TREND_RECORD_SIZE + 1, with its time first.
                FileGet(fno, d, (r - 1) * TREND_RECORD_SIZE + 1)
                m_Dates.Add(d)
                For g As Integer = 0 To m_GasNo.Count - 1
                    Dim v As Single
                    ' GetData receives the 1-based record number and the sensor's slot number, not
                    ' its list position.
                    GetData(r, fno, m_GasNo(g), v)
                    m_Values(g).Add(v)
                Next
            Next
        Finally
            FileClose(fno)
        End Try
    End Sub

    ''' <summary>
    ''' Colours follow the slot number rather than the list position, so a sensor keeps its colour
    ''' whichever other sensors are enabled. Slot 6 and any higher slot get TrendColor6.
    ''' </summary>
    Private Function TrendColor(ByVal gasNo As Integer) As Color
        Select Case gasNo
            Case 1 : Return g_Setting.TrendColor1
            Case 2 : Return g_Setting.TrendColor2
            Case 3 : Return g_Setting.TrendColor3
            Case 4 : Return g_Setting.TrendColor4
            Case 5 : Return g_Setting.TrendColor5
            Case Else : Return g_Setting.TrendColor6
        End Select
    End Function

    Private Sub picTrend_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles picTrend.Resize
        ' The legend columns, plot rectangle and axis labels all depend on the client size, so
        ' every resize needs a full repaint.
        picTrend.Invalidate()
    End Sub

    Private Sub picTrend_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picTrend.Paint
        Dim g As Graphics = e.Graphics
        Dim fnt As Font = Me.Font
        Dim lineH As Integer = CInt(fnt.GetHeight(g))
        ' The plot starts below one legend line per three sensors; for example, 4 sensors need (4
        ' + 2) \ 3 = 2 lines. It leaves 60 pixels on the left for the % labels. Its height depends
        ' on Top, so it is set on the next line, leaving two text lines below for the time labels.
        Dim plot As New Rectangle(60, 10 + lineH * ((m_GasNo.Count + 2) \ 3) + 6, picTrend.ClientSize.Width - 80, 0)
        plot.Height = picTrend.ClientSize.Height - plot.Top - lineH * 2 - 10
        ' When the area is too small, nothing is drawn at all, not even the legend.
        If plot.Width < 20 OrElse plot.Height < 20 Then Exit Sub

        ' Legend: colour, name and range of each sensor, three to a line.
        For i As Integer = 0 To m_GasNo.Count - 1
            ' Sensor i goes in column i Mod 3 and row i \ 3; for example, i = 4 is the second
            ' column of the second line.
            Dim x As Integer = 10 + (i Mod 3) * ((picTrend.ClientSize.Width - 20) \ 3)
            Dim y As Integer = 6 + (i \ 3) * lineH
            Using b As New SolidBrush(TrendColor(m_GasNo(i)))
                g.FillRectangle(b, x, y + 3, 16, lineH - 6)
            End Using
            g.DrawString(m_GasName(i) & " (0 - " & Format(m_GasFull(i), g_ClsOther.GasValueFormat(m_GasPoint(i))) & m_GasUnit(i) & ")", _
                         fnt, Brushes.Black, x + 20, y)
        Next

        ' Frame and grid: 0 to 100 % of full scale in quarters.
        g.DrawRectangle(Pens.Black, plot)
        For q As Integer = 0 To 4
            ' q = 0 is the bottom (0 %) and q = 4 the top (100 %). Only q 1 to 3 get grid lines,
            ' because the frame already draws the edges.
            Dim y As Integer = plot.Bottom - plot.Height * q \ 4
            If q > 0 AndAlso q < 4 Then g.DrawLine(Pens.LightGray, plot.Left + 1, y, plot.Right - 1, y)
            Dim s As String = CStr(q * 25) & "%"
            ' The label is right-aligned 4 pixels left of the frame and centred on its grid line.
            g.DrawString(s, fnt, Brushes.Black, plot.Left - g.MeasureString(s, fnt).Width - 4, y - lineH / 2.0F)
        Next

        ' With no records, Message035 is shown followed by m_Message, which holds the missing
        ' path, the error text, or nothing.
        If m_Dates.Count = 0 Then
            g.DrawString(g_ClsAppMessage.GetMessage("Message035") & vbCrLf & m_Message, fnt, Brushes.Black, plot.Left + 8, plot.Top + 8)
            Exit Sub
        End If

        ' Time axis: first, middle and last record time.
        Dim first As Date = m_Dates(0)
        Dim span As Double = (m_Dates(m_Dates.Count - 1) - first).TotalSeconds
        For k As Integer = 0 To 2
            ' The labels use records 0, (n - 1) \ 2 and n - 1; for n = 5 these are 0, 2 and 4.
            ' Subtracting w * k / 2 left-aligns the first label, centres the middle one and
            ' right-aligns the last.
            Dim s As String = CStr(m_Dates((m_Dates.Count - 1) * k \ 2))
            Dim w As Single = g.MeasureString(s, fnt).Width
            g.DrawString(s, fnt, Brushes.Black, plot.Left + plot.Width * k / 2.0F - w * k / 2.0F, plot.Bottom + 4)
        Next

        ' Clipping keeps values above full scale or below zero inside the frame.
        g.SetClip(plot)
        For i As Integer = 0 To m_GasNo.Count - 1
            Using p As New Pen(TrendColor(m_GasNo(i)), 2)
                Dim prev As PointF
                Dim havePrev As Boolean = False
                For r As Integer = 0 To m_Dates.Count - 1
                    Dim v As Single = m_Values(i)(r)
                    ' Marker numbers (no value, OFF, OVER, alarm codes) are not drawn.
                    If (v <= -100 AndAlso v = Math.Floor(v)) OrElse m_GasFull(i) <= 0 Then
                        havePrev = False
                        Continue For
                    End If
                    Dim x As Single
                    ' When all times are equal, or there is a single record, x is spread by record
                    ' index; Math.Max keeps the divisor at least 1.
                    If span > 0 Then
                        x = plot.Left + CSng(plot.Width * (m_Dates(r) - first).TotalSeconds / span)
                    Else
                        x = plot.Left + CSng(plot.Width * r / Math.Max(1, m_Dates.Count - 1))
                    End If
                    ' The value is a fraction of full scale: with full 200 and v = 50, the point
                    ' sits 25 % up the plot.
                    Dim pt As New PointF(x, plot.Bottom - plot.Height * v / m_GasFull(i))
                    If havePrev Then
                        g.DrawLine(p, prev, pt)
                    ElseIf m_Dates.Count = 1 Then
                        g.DrawEllipse(p, pt.X - 2, pt.Y - 2, 4, 4)
                    End If
                    prev = pt
                    havePrev = True
                Next
            End Using
        Next
        g.ResetClip()
    End Sub

End Class
