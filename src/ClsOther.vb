Option Explicit On

Imports System.IO
Imports System.Reflection
Imports System.Text

''' <summary>
''' Helpers behind g_ClsOther: gas values between the detectors' text and hex forms and the
''' screen, unit codes, SQL text fields, file and form helpers, and compaction of the log
''' database.
''' </summary>
''' <remarks>
''' Negative whole numbers below -99 are markers, not gas values: -101 and -100 no value,
''' -121 a level that is off (eight asterisks from the detector), -118 and -137 over range, and
''' the event codes &amp;HFF00 + n (-256 to -1) as CheckToEventValue gives them.
''' </remarks>
Public Class ClsOther

#Region "SQL text"

    ' The value as text, cut to length characters; Nothing and NULL give "".
    Private Function NullsToText(ByVal value As Object, ByVal length As Integer) As String
        If value Is Nothing OrElse value Is DBNull.Value Then
            Return ""
        End If
        Dim s As String = CStr(value)
        If s.Length > length Then
            s = s.Substring(0, length)
        End If
        Return s
    End Function

    ''' <summary>A value for a quoted SQL text field: at most length characters, NULL as "".</summary>
    Public Function ChkNulls(ByVal value As Object, ByVal length As Integer) As String
        Return NullsToText(value, length)
    End Function

    ''' <summary>As ChkNulls, with single quotes doubled so the text stays inside its SQL quotes.</summary>
    Public Function ChkNullsQuotes(ByVal value As Object, ByVal length As Integer) As String
        Return NullsToText(value, length).Replace("'", "''")
    End Function

#End Region

#Region "Gas values"

    ''' <summary>A 16-bit level from the detector's memory (two bytes, high first) as a signed number.</summary>
    Public Function code2ppm(ByVal code As Integer) As Single
        code = code And &HFFFF
        If code >= &H8000 Then
            Return CSng(code - &H10000)
        End If
        Return CSng(code)
    End Function

    ''' <summary>
    ''' A value field of a detector reply: decimal text such as "    20.9" or "+0050.0" (a "+"
    ''' is allowed). A text without a decimal point is the whole number value x 10 ^ point, as the
    ''' GX-6100, 9000Series and EAGLE3 send their levels ("     125" with point 1 gives 12.5, see
    ''' their Str2Single); with a point it is the value itself (the resolution "0.1" of GJ). A
    ''' field of asterisks gives -121. withPoint is True in every caller.
    ''' </summary>
    Public Function CheckToGasValuePoint(ByVal withPoint As Boolean, ByVal text As String, ByVal point As Integer) As Single
        Dim t As String = Trim(text)
        If t = "" OrElse t.Replace("*", "") = "" Then
            Return -121
        End If
        Dim v As Single = CSngComma(t)
        If point <= 0 OrElse t.IndexOf("."c) >= 0 OrElse t.IndexOf(","c) >= 0 Then
            Return v
        End If
        Return CSng(v * 0.1 ^ point)
    End Function

    ''' <summary>
    ''' A value as the detectors and the station read it: decimal text with point decimals
    ''' (fewer when that does not fit), right-aligned in length characters, so 20.9 with point 1
    ''' and length 8 gives "    20.9" and a cylinder's 50 with point 4 and length 5 gives
    ''' "50.00". A marker, the "no reading" value &amp;HDDDD (56797) that a reply of asterisks
    ''' gives, or a value whose whole part does not fit gives "*****". withPoint is True in every
    ''' caller.
    ''' </summary>
    Public Function GasValueAtFormatSendPoint(ByVal withPoint As Boolean, ByVal value As Single, ByVal point As Integer, ByVal length As Integer) As String
        If IsMarker(value) OrElse value = &HDDDD Then
            Return "*****"
        End If
        For p As Integer = Math.Max(point, 0) To 0 Step -1
            Dim s As String = value.ToString(GasValueFormat(p), Globalization.CultureInfo.InvariantCulture)
            If s.Length <= length Then
                Return s.PadLeft(length)
            End If
        Next
        Return "*****"
    End Function

    ''' <summary>
    ''' A value for the station's five-character result fields: the value with point decimals,
    ''' or "*****" for a marker, the "no reading" value &amp;HDDDD or a value that does not fit.
    ''' </summary>
    Public Function GasValueAtFormatSendPointSDM(ByVal withPoint As Boolean, ByVal value As Single, ByVal point As Integer) As String
        If IsMarker(value) OrElse value = &HDDDD Then
            Return "*****"
        End If
        Dim s As String = Format(value, GasValueFormat(point))
        If s.Length > 5 Then
            Return "*****"
        End If
        Return s
    End Function

    ''' <summary>The number of decimals of a resolution text: "0.05" gives 2, "1" gives 0.</summary>
    Public Function CheckPointPos(ByVal text As String) As Integer
        Dim t As String = Trim(text).Replace(",", ".")
        Dim dot As Integer = t.IndexOf("."c)
        If dot < 0 Then
            Return 0
        End If
        Return t.Length - dot - 1
    End Function

    ''' <summary>An event byte (its decimal text) as the signed event code &amp;HFF00 + byte: 74 gives -182.</summary>
    Public Function CheckToEventValue(ByVal text As String) As Integer
        Return CInt(text) - 256
    End Function

    ''' <summary>The format string for point decimals: 0 gives "0", 2 gives "0.00".</summary>
    Public Function GasValueFormat(ByVal point As Object) As String
        Dim p As Integer = CInt(point)
        If p <= 0 Then
            Return "0"
        End If
        Return "0." & New String("0"c, p)
    End Function

    ' True for the marker numbers that stand for no value, a level that is off ("*****", as the windows test for it), or an event.
    Private Function IsMarker(ByVal value As Single) As Boolean
        Return value <= -100 AndAlso value = Math.Floor(value)
    End Function

    ' The text shown for a marker number.
    Private Function MarkerText(ByVal value As Single) As String
        Select Case CInt(value)
            Case -101, -100
                Return "---"
            Case -121
                Return "*****"
            Case -118, -137
                Return "OVER"
            Case -173
                Return "WARNING"
            Case -174
                Return "ALARM"
            Case -175
                Return "ALARM H"
            Case -182
                Return "USER"
        End Select
        Return CStr(CInt(value))
    End Function

    ''' <summary>
    ''' A gas value for the screen with point decimals; above the IR high-range change point
    ''' (changePoint, when not -101) with highPoint decimals. Marker numbers give their text.
    ''' </summary>
    Public Function GasValueAtFormat(ByVal value As Single, ByVal point As Integer, Optional ByVal fullScale As Single = -101, Optional ByVal changePoint As Single = -101, Optional ByVal highPoint As Integer = -101, Optional ByVal highFullScale As Single = -101, Optional ByVal unit As String = "", Optional ByVal withUnit As Boolean = False) As String
        If IsMarker(value) Then
            Return MarkerText(value)
        End If
        Dim p As Integer = point
        If changePoint <> -101 AndAlso highPoint <> -101 AndAlso value > changePoint Then
            p = highPoint
        End If
        Dim s As String = Format(value, GasValueFormat(p))
        If withUnit Then
            s &= unit
        End If
        Return s
    End Function

    ''' <summary>"OVER" when a numeric value exceeds the full scale (or a larger upper limit); else the value.</summary>
    Public Function CheckGasFullScale_(ByVal value As String, ByVal fullScale As Single, ByVal upperLimit As Single) As String
        If Not IsNumericComma(value) Then
            Return value
        End If
        Dim limit As Single = fullScale
        If upperLimit > limit Then
            limit = upperLimit
        End If
        If CSngComma(value) > limit Then
            Return "OVER"
        End If
        Return value
    End Function

    ''' <summary>"-OVER" when a numeric value lies below minus the upper limit; else the value.</summary>
    Public Function MinusOverCheck(ByVal value As String, ByVal upperLimit As Single) As String
        If IsNumericComma(value) AndAlso upperLimit > 0 AndAlso CSngComma(value) < -upperLimit Then
            Return "-OVER"
        End If
        Return value
    End Function

    ''' <summary>The full scale a row's values are checked against.</summary>
    Public Function catFS(ByVal fullScale As Object, ByVal count As Object) As String
        Return CStr(fullScale)
    End Function

    ''' <summary>A formatted row value as it goes into the list.</summary>
    Public Function catData(ByVal code As Integer, ByVal value As Object, ByVal count As Object, ByVal flag As Object) As String
        Return CStr(value)
    End Function

    ''' <summary>
    ''' The unit shown after a value: the IR high-range unit when the value lies above the
    ''' full scale and a high-range unit is given, else the sensor's unit.
    ''' </summary>
    Public Function UnitStr(ByVal code As Integer, ByVal count As Object, ByVal value As Single, ByVal fullScale As Single, ByVal highUnit As String, ByVal unit As Object, ByVal flag As Object) As String
        If value > fullScale AndAlso Trim(highUnit) <> "" AndAlso highUnit <> "-101" Then
            Return highUnit
        End If
        Return CStr(unit)
    End Function

    ''' <summary>A value rounded to the sensor's resolution (digit); roundUp rounds up instead.</summary>
    Public Function DigitToFormat(ByVal value As Single, ByVal digit As Single, ByVal roundUp As Boolean) As Single
        If digit <= 0 Then
            Return value
        End If
        If roundUp Then
            Return CSng(Math.Ceiling(Math.Round(value / digit, 6)) * digit)
        End If
        Return CSng(Math.Round(value / digit, MidpointRounding.AwayFromZero) * digit)
    End Function

    ''' <summary>A value as text with as many decimals as its resolution (digit) has.</summary>
    Public Function DigitToFormat2(ByVal value As Single, ByVal digit As Single) As String
        Return Format(value, GasValueFormat(CheckPointPos(CStr(digit))))
    End Function

    ''' <summary>A value cut (not rounded) to point decimals.</summary>
    Public Function TrancatePoint(ByVal value As Single, ByVal point As Integer) As Single
        If point < 0 Then
            Return value
        End If
        Return CSng(Math.Truncate(Math.Round(value * 10 ^ point, 3)) / 10 ^ point)
    End Function

    ''' <summary>A level entered on a device window, rounded to the sensor's resolution before it is sent.</summary>
    Public Function CreateDenstSend(ByVal value As Single, ByVal digit As Single) As Single
        Return DigitToFormat(value, digit, False)
    End Function

    ''' <summary>The code a snapshot status is shown with (as an event code).</summary>
    Public Function SnapDataSts(ByVal status As Integer) As Integer
        If status = 0 Then
            Return 0
        End If
        Return (status And &HFF) - 256
    End Function

    ''' <summary>The background of an event code's cell.</summary>
    Public Function EventColor(ByVal status As Object) As Color
        Select Case CInt(status)
            Case -173
                Return Color.Yellow
            Case -174
                Return Color.Orange
            Case -175, -118, -137
                Return Color.Red
            Case -182
                Return Color.LightBlue
        End Select
        Return Color.White
    End Function

#End Region

#Region "Units and names"

    ''' <summary>A unit code of the detectors as text: 0 vol%, 1 %LEL, 2 ppm, 3 ppb, 4 %.</summary>
    Public Function CodeUnitStr(ByVal unitCode As Object) As String
        Select Case CInt(Val(unitCode))
            Case 0 : Return "vol%"
            Case 1 : Return "%LEL"
            Case 2 : Return "ppm"
            Case 3 : Return "ppb"
            Case 4 : Return "%"
        End Select
        Return " "
    End Function

    ''' <summary>The unit code of a unit text, the inverse of CodeUnitStr; -1 when unknown.</summary>
    Public Function StrUnitCode(ByVal unit As String) As Integer
        Select Case Trim(unit).ToLower()
            Case "vol%" : Return 0
            Case "%lel" : Return 1
            Case "ppm" : Return 2
            Case "ppb" : Return 3
            Case "%" : Return 4
        End Select
        Return -1
    End Function

    ''' <summary>"name(fullscale unit)", e.g. "CO(500ppm)"; the full scale with point decimals.</summary>
    Public Function GasNameAndUnitStr(ByVal name As String, ByVal unit As String, ByVal fullScale As Single, ByVal point As Integer) As String
        Return Trim(name) & "(" & Format(fullScale, GasValueFormat(point)) & Trim(unit) & ")"
    End Function

    ''' <summary>The gas name a detector uses for a cylinder's gas name: "Isobutane" gives "i-C4H10".</summary>
    Public Function ChemicalFormula(ByVal name As String) As String
        Select Case Trim(name)
            Case "Isobutane" : Return "i-C4H10"
            Case "Hexane" : Return "C6H14"
            Case "Propane" : Return "C3H8"
            Case "Pentane" : Return "C5H12"
            Case "Isobutylene" : Return "C4H8"
            Case "Nitrogen" : Return "N2"
        End Select
        Return Trim(name)
    End Function

    ''' <summary>
    ''' Splits one gas of a cylinder name, "H2S (25 ppm)", into the gas ("H2S"), the
    ''' concentration text ("25") and the unit ("ppm").
    ''' </summary>
    Public Sub PickupNumeric(ByVal line As String, ByRef chemical As String, ByRef value As String, ByRef unit As String)
        Dim open As Integer = line.IndexOf("("c)
        If open < 0 Then
            chemical = Trim(line)
            value = "0"
            unit = ""
            Return
        End If
        chemical = Trim(line.Substring(0, open))
        Dim inner As String = line.Substring(open + 1)
        Dim close As Integer = inner.IndexOf(")"c)
        If close >= 0 Then
            inner = inner.Substring(0, close)
        End If
        inner = Trim(inner)
        Dim i As Integer = 0
        While i < inner.Length AndAlso (Char.IsDigit(inner(i)) OrElse inner(i) = "."c OrElse inner(i) = ","c)
            i += 1
        End While
        value = inner.Substring(0, i)
        If value = "" Then
            value = "0"
        End If
        unit = Trim(inner.Substring(i))
    End Sub

    ''' <summary>The trend folder of a FolderID "MM/YY": its parts swapped, "YYMM".</summary>
    Public Function SwitchRL(ByVal folderId As String) As String
        Dim parts() As String = Split(folderId, "/")
        If parts.Length <> 2 Then
            Return folderId
        End If
        Return parts(1) & parts(0)
    End Function

#End Region

#Region "Input checks"

    ''' <summary>True when the text has 1 to length characters, all letters or digits.</summary>
    Public Function IsAlphaNumeric(ByVal text As String, ByVal length As Integer) As Boolean
        If text Is Nothing OrElse text.Length = 0 OrElse text.Length > length Then
            Return False
        End If
        For Each c As Char In text
            If Not Char.IsLetterOrDigit(c) OrElse AscW(c) > 127 Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' True when a typed key may go into a text the detector stores: Backspace, letters and
    ''' digits, a space when allowSpace, other printable ASCII when allowSymbol.
    ''' </summary>
    Public Function CheckE2Chr(ByVal keyAscii As Integer, ByVal allowSpace As Boolean, ByVal allowSymbol As Boolean) As Boolean
        If keyAscii = 8 Then
            Return True
        End If
        If (keyAscii >= 48 AndAlso keyAscii <= 57) OrElse (keyAscii >= 65 AndAlso keyAscii <= 90) OrElse (keyAscii >= 97 AndAlso keyAscii <= 122) Then
            Return True
        End If
        If keyAscii = 32 Then
            Return allowSpace
        End If
        If keyAscii > 32 AndAlso keyAscii < 127 Then
            Return allowSymbol
        End If
        Return False
    End Function

#End Region

#Region "Forms and controls"

    ''' <summary>
    ''' Adds an image file (a bitmap or an icon) to an image list. The file is read through a
    ''' stream, so a "\" path also opens where only the file classes map it (Mono's IOMAP).
    ''' </summary>
    Public Sub AddBmpToImageList(ByVal imgList As ImageList, ByVal fileName As String)
        Using fs As New FileStream(fileName, FileMode.Open, FileAccess.Read)
            If Path.GetExtension(fileName).ToLower() = ".ico" Then
                imgList.Images.Add(New Icon(fs).ToBitmap())
            Else
                Using img As Image = Image.FromStream(fs)
                    imgList.Images.Add(New Bitmap(img))
                End Using
            End If
        End Using
    End Sub

    ''' <summary>The first form of the given type that the owner owns, or Nothing.</summary>
    Public Function GetOwnedFormByType(ByVal owner As Form, ByVal formType As Type) As Form
        For Each frm As Form In owner.OwnedForms
            If frm.GetType() Is formType Then
                Return frm
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>The control of that name among the controls and their children, or Nothing.</summary>
    Public Function GetControlByName(ByVal controls As Control.ControlCollection, ByVal name As String) As Control
        Dim found() As Control = controls.Find(name, True)
        If found.Length = 0 Then
            Return Nothing
        End If
        Return found(0)
    End Function

    ''' <summary>The index of the node with that text among the nodes, or -1.</summary>
    Public Function GetTreeViewNodeIndex(ByVal nodes As TreeNodeCollection, ByVal text As String) As Integer
        For i As Integer = 0 To nodes.Count - 1
            If nodes(i).Text = text Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' A list as text for printing, CSV and the clipboard: the title line, the column-name line,
    ''' then one line per row, fields joined by sep. The stream is rewound.
    ''' </summary>
    Public Function ListView2Stream(ByVal lvw As ListView, ByVal title As String, ByVal sep As String) As MemoryStream
        Dim ms As New MemoryStream()
        Dim writer As New StreamWriter(ms)
        writer.Write(title)
        writer.Write(vbNewLine)
        Dim names As New List(Of String)
        For Each col As ColumnHeader In lvw.Columns
            names.Add(col.Text)
        Next
        writer.Write(String.Join(sep, names.ToArray()))
        writer.Write(vbNewLine)
        For Each item As ListViewItem In lvw.Items
            Dim fields As New List(Of String)
            For i As Integer = 0 To lvw.Columns.Count - 1
                If i < item.SubItems.Count Then
                    fields.Add(item.SubItems(i).Text)
                Else
                    fields.Add("")
                End If
            Next
            writer.Write(String.Join(sep, fields.ToArray()))
            writer.Write(vbNewLine)
        Next
        writer.Flush()
        ms.Seek(0, SeekOrigin.Begin)
        Return ms
    End Function

    ''' <summary>True when a printer of that name is installed.</summary>
    Public Function ExistPrinter(ByVal printerName As String) As Boolean
        If printerName Is Nothing OrElse printerName = "" Then
            Return False
        End If
        For Each name As String In Drawing.Printing.PrinterSettings.InstalledPrinters
            If name = printerName Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Fills the name of the operating system and tells whether windows opened from the log
    ''' browser are to be owned by the main window (every system but Windows before Vista).
    ''' </summary>
    Public Function getOs(ByRef osName As Object) As Boolean
        Dim os As OperatingSystem = Environment.OSVersion
        osName = os.VersionString
        Return Not (os.Platform = PlatformID.Win32NT AndAlso os.Version.Major < 6)
    End Function

#End Region

#Region "Files"

    ''' <summary>Writes an embedded resource of the program to a file.</summary>
    Public Sub Resorce2File(ByVal resourceName As String, ByVal filePath As String)
        Using src As Stream = Assembly.GetExecutingAssembly().GetManifestResourceStream(resourceName)
            If src Is Nothing Then
                Throw New FileNotFoundException("The program has no resource " & resourceName & ".", resourceName)
            End If
            Using dst As New FileStream(filePath, FileMode.Create)
                src.CopyTo(dst)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Compacts an Access database: the Jet engine copies it compacted to a temporary file,
    ''' which then replaces the original.
    ''' </summary>
    Public Sub CompactMDB(ByVal mdbPath As String, ByVal password As String)
        Dim tmpPath As String = g_ClsStringHandler.GetMainFileName(mdbPath) & "_compact.mdb"
        If File.Exists(tmpPath) Then
            File.Delete(tmpPath)
        End If
        Dim provider As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source="
        Dim pwd As String = ""
        If password IsNot Nothing AndAlso password <> "" Then
            pwd = ";Jet OLEDB:Database Password=" & password
        End If
        Dim jro As Object = CreateObject("JRO.JetEngine")
        jro.CompactDatabase(provider & mdbPath & pwd, provider & tmpPath & pwd)
        File.Delete(mdbPath)
        File.Move(tmpPath, mdbPath)
    End Sub

#End Region

End Class
