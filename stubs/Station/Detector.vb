' Stand-in for a gas detector docked in the station (channel 02 of the frames): GX-Force, the Welretro
' "-04" family, GW-3, and the older direct-linked GX-6100 / 9000Series / EAGLE3 (which answer the
' station's identification themselves, so DockingE2 makes a GhostSDM of them). Settings written are kept
' and read back; concentrations follow the cylinder gas fed by the station; zero/span calibration,
' fast-bump record, log flash image (EP), log clear (XC) and power-off (RO) work from this state.

Public Enum DetectorKind
    GXForce
    Welretro
    GW3
    Ghost
End Enum

Public Class Gas
    Public Name As String
    Public FullScale As Double
    Public Digits As Integer
    Public Unit As String
    Public Ambient As Double

    Public Sub New(ByVal name As String, ByVal fullScale As Double, ByVal digits As Integer, ByVal unit As String, ByVal ambient As Double)
        Me.Name = name : Me.FullScale = fullScale : Me.Digits = digits : Me.Unit = unit : Me.Ambient = ambient
    End Sub

    ' A gas value on the wire: decimal text with Digits decimals, right-aligned in 8 characters
    ' (ClsOther.CheckToGasValuePoint / GasValueAtFormatSendPoint in the program), e.g. "    20.9".
    Public Function Format(ByVal v As Double) As String
        Return v.ToString("F" & Digits, Globalization.CultureInfo.InvariantCulture).PadLeft(8)
    End Function

    ' Read back such a text; one without a decimal point counts in units of the last digit.
    Public Function Parse(ByVal text As String) As Double
        Dim t As String = text.Trim().Replace(",", ".")
        Dim v As Double
        If Not Double.TryParse(t, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, v) Then Return Double.NaN
        If t.IndexOf("."c) < 0 Then v = v / Math.Pow(10, Digits)
        Return v
    End Function
End Class

Public Class Detector
    Public Kind As DetectorKind
    Public Model As String            ' as the detector reports it (GX-Force, CO-04, GW-3(CO), GX-6100 ...)
    Public Serial As String           ' 20 chars
    Public ManufactureNo As String    ' 20 chars
    Public Gases As New List(Of Gas)
    Public PoweredOn As Boolean = True
    Public BlockSize As Integer       ' EP block (IRDA_GETN)
    Public FlashSize As Integer
    Public ShortEpHeader As Boolean   ' GW3/Welretro: data right after "EP,R,"; others after "EP,R,XXXX,"
    Public PowerRecordSize As Integer

    Private m_Store As New Dictionary(Of String, String)
    Private m_StationIds As New Dictionary(Of String, String)
    Private m_UserIds As New Dictionary(Of String, String)
    Private m_ClockOffset As TimeSpan = TimeSpan.Zero
    Private m_LastCal(), m_LastBump() As String          ' 31-char SO/BO blocks per sensor
    Private m_CalSdm(), m_BumpSdm() As String            ' H1/H3 station serial per sensor
    Private m_ZeroChecks As Integer = -1
    Private m_SpanChecks As Integer = -1
    Private m_SpanTarget() As String
    Private m_ZeroOk As Boolean
    Private m_PowerEvents As New List(Of KeyValuePair(Of Date, Boolean))
    Private m_Flash() As Byte

    ' Pass characters of SZ,C / S2,C (the program's checks of them disagree, so options).
    Public Shared ZeroPassChar As String = "1"
    Public Shared ZeroFailChar As String = "0"
    Public Shared SpanPassChar As String = "0"
    Public Shared SpanFailChar As String = "1"
    Public Shared GXForceBlockSize As Integer = 512
    Public Shared LastTestDays As Integer = 7     ' last calibration and bump this many days ago (intervals: 30)

    ' model: GXForce, a "-04" model (CO-04 ...), GW3 or GW-3(..)/CMS-4, GX6100, NineK (9000Series), EAGLE3.
    Public Shared Function Create(ByVal model As String, ByVal serial As String) As Detector
        Dim d As New Detector
        Dim m As String = model.ToUpper()
        If m = "GXFORCE" OrElse m = "GX-FORCE" Then
            d.Kind = DetectorKind.GXForce : d.Model = "GX-Force"
            d.Gases.Add(New Gas("CH4", 100, 0, "%LEL", 0))
            d.Gases.Add(New Gas("O2", 40, 1, "vol%", 20.9))
            d.Gases.Add(New Gas("H2S", 30, 1, "ppm", 0))
            d.Gases.Add(New Gas("CO", 500, 0, "ppm", 0))
            d.BlockSize = GXForceBlockSize : d.FlashSize = &H100000 : d.PowerRecordSize = &H100
        ElseIf m.EndsWith("-04") OrElse m.Contains("-04(") OrElse m.Contains("-04BT") OrElse m.Contains("-04G") OrElse m = "WELRETRO" Then
            d.Kind = DetectorKind.Welretro : d.Model = If(m = "WELRETRO", "CO-04", model)
            AddFamilyGases(d, d.Model)
            d.BlockSize = 256 : d.FlashSize = &H100000 : d.PowerRecordSize = &H100 : d.ShortEpHeader = True
        ElseIf m.StartsWith("GW") OrElse m = "CMS-4" Then
            d.Kind = DetectorKind.GW3 : d.Model = If(m = "GW3" OrElse m = "GW-3", "GW-3(CO)", model)
            AddFamilyGases(d, d.Model)
            d.BlockSize = 256 : d.FlashSize = &H20000 : d.PowerRecordSize = 16 : d.ShortEpHeader = True
        ElseIf m = "GX6100" OrElse m = "GX-6100" OrElse m = "NINEK" OrElse m = "9000SERIES" OrElse m = "EAGLE3" Then
            d.Kind = DetectorKind.Ghost
            d.Model = If(m = "EAGLE3", "EAGLE3", If(m.StartsWith("GX"), "GX-6100", "9000Series"))
            d.Gases.Add(New Gas("CH4", 100, 0, "%LEL", 0))
            d.Gases.Add(New Gas("O2", 40, 1, "vol%", 20.9))
            d.Gases.Add(New Gas("H2S", 30, 1, "ppm", 0))
            d.Gases.Add(New Gas("CO", 500, 0, "ppm", 0))
            d.Gases.Add(New Gas("SO2", 20, 1, "ppm", 0))
            d.Gases.Add(New Gas("NH3", 75, 0, "ppm", 0))
            d.BlockSize = 512 : d.FlashSize = &H100000 : d.PowerRecordSize = &H100
        Else
            Return Nothing
        End If
        d.Serial = serial.PadRight(20).Substring(0, 20)
        d.ManufactureNo = ("M" & serial).PadRight(20).Substring(0, 20)
        Dim n As Integer = d.SensorCount
        ReDim d.m_LastCal(n - 1) : ReDim d.m_LastBump(n - 1) : ReDim d.m_CalSdm(n - 1) : ReDim d.m_BumpSdm(n - 1)
        For i As Integer = 0 To n - 1
            d.m_LastCal(i) = Now.AddDays(-LastTestDays).ToString("yyMMdd") & "090000," & "00000000," & "00000000,"
            d.m_LastBump(i) = d.m_LastCal(i)
            d.m_CalSdm(i) = New String(" "c, 20)
            d.m_BumpSdm(i) = New String(" "c, 20)
        Next
        d.PowerOn()
        Return d
    End Function

    ' Gases of the one/two-sensor models by the letters of the model name.
    Private Shared Sub AddFamilyGases(ByVal d As Detector, ByVal model As String)
        Dim m As String = model.ToUpper()
        If m.Contains("CX") Then
            d.Gases.Add(New Gas("O2", 40, 1, "vol%", 20.9))
            d.Gases.Add(New Gas("CO", 500, 0, "ppm", 0))
        ElseIf m.Contains("HS") Then
            d.Gases.Add(New Gas("H2S", 30, 1, "ppm", 0))
        ElseIf m.Contains("OX") OrElse m.Contains("O2") Then
            d.Gases.Add(New Gas("O2", 40, 1, "vol%", 20.9))
        Else
            d.Gases.Add(New Gas("CO", 500, 0, "ppm", 0))
        End If
    End Sub

    ' GW3/Welretro answer every per-sensor list with two sensor slots; the others with their gases.
    Public ReadOnly Property SensorCount As Integer
        Get
            If Kind = DetectorKind.GW3 OrElse Kind = DetectorKind.Welretro Then Return 2
            Return Gases.Count
        End Get
    End Property

    Public Function GasAt(ByVal i As Integer) As Gas
        If i < Gases.Count Then Return Gases(i)
        Return Nothing
    End Function

    Public Sub PowerOn()
        PoweredOn = True
        m_PowerEvents.Add(New KeyValuePair(Of Date, Boolean)(Now, True))
        m_Flash = Nothing
    End Sub

    Public Sub PowerOff()
        If Not PoweredOn Then Return
        PoweredOn = False
        m_PowerEvents.Add(New KeyValuePair(Of Date, Boolean)(Now, False))
        m_Flash = Nothing
    End Sub

    Private ReadOnly Property DeviceNow As Date
        Get
            Return Now + m_ClockOffset
        End Get
    End Property

    ' Per-sensor list of fixed-width fields joined by commas (stride width+1).
    Private Function PerSensor(ByVal f As Func(Of Integer, String)) As String
        Dim parts As New List(Of String)
        For i As Integer = 0 To SensorCount - 1
            parts.Add(f(i))
        Next
        Return String.Join(",", parts.ToArray())
    End Function

    ' Concentration now: the gas of the open valve's cylinder if the station feeds one, else ambient.
    Public Function Concentration(ByVal st As Station, ByVal i As Integer) As Double
        Dim g As Gas = GasAt(i)
        If g Is Nothing Then Return 0
        Dim c As Double
        If st.GasFlowing(g.Name, c) Then Return c
        Return g.Ambient
    End Function

    Private Function DensityText(ByVal st As Station) As String
        Return PerSensor(Function(i)
                             Dim g As Gas = GasAt(i)
                             If g Is Nothing Then Return "********"
                             Return g.Format(Concentration(st, i))
                         End Function)
    End Function

    ' Block of GJ,R: nnn(3) name(10) fullscale(8) resolution(8) unit(4), blocks 34 apart.
    Private Function GasTableText() As String
        Return PerSensor(Function(i)
                             Dim g As Gas = GasAt(i)
                             If g Is Nothing Then Return New String("*"c, 33)
                             Return (i + 1).ToString("000") & g.Name.PadRight(10) & g.Format(g.FullScale) & Resolution(g).PadLeft(8) & g.Unit.PadRight(4)
                         End Function)
    End Function

    ' The resolution is decimal text: its digits after "." give the point.
    Private Shared Function Resolution(ByVal g As Gas) As String
        Return If(g.Digits = 0, "1", "0." & New String("0"c, g.Digits - 1) & "1")
    End Function

    ' A GX-Force gas's levels as its gas table (LI) holds them, 8 wide, "********" = off: warn, alarm,
    ' alarmH, STEL, TWA, auto-calibration value, then the low/high limits of alarm, STEL, TWA and
    ' calibration. The program's edit window checks the levels against these limits before it saves.
    Private Shared Function LevelTexts(ByVal g As Gas) As String()
        Dim off As Double = Double.NaN
        Dim v() As Double
        Select Case g.Name
            Case "CH4" : v = New Double() {10, 50, 50, off, off, 0, 5, 60, off, off, off, off, 0, 10}
            Case "O2" : v = New Double() {19.5, 18, 25, off, off, 20.9, 10, 30, off, off, off, off, 19, 23}
            Case "H2S" : v = New Double() {5, 30, 30, 5, 1, 0, 1, 30, 1, 30, 1, 30, 0, 3}
            Case Else : v = New Double() {25, 50, 500, 200, 25, 0, 10, 500, 10, 500, 10, 500, 0, 50}   ' CO
        End Select
        Return Array.ConvertAll(v, Function(x) If(Double.IsNaN(x), "********", g.Format(x)))
    End Function

    ' Hex text of a Single (Hex2Single in the program), for the GX-Force HA channels.
    Private Shared Function SingleHex(ByVal v As Single) As String
        Return BitConverter.ToInt32(BitConverter.GetBytes(v), 0).ToString("X8")
    End Function

    ' Answers one channel-02 request. Returns the reply data, or Nothing when a binary reply was put in rawReply.
    Public Function Handle(ByVal st As Station, ByVal req As Request, ByRef rawReply As String) As String
        Dim cmd As String = req.Command
        Dim s As String = req.SubCommand
        Dim data As String = req.Data
        rawReply = Nothing
        If Model = "EAGLE3" Then
            Dim eagle As String = EagleAnswer(req)
            If eagle IsNot Nothing Then Return eagle
        End If
        If Kind = DetectorKind.Ghost AndAlso s = "R" Then
            Dim ghost As String = GhostRead(cmd, req.Param)
            If ghost IsNot Nothing Then Return ghost
        End If

        Select Case cmd & "," & s
            Case "RC,R"
                Select Case Kind
                    Case DetectorKind.Welretro : Return "SDM-04  ," & Model.PadRight(12)
                    Case DetectorKind.GW3 : Return "GW-3    ,GW-3"
                    Case Else : Return Model
                End Select
            Case "U2,R"
                If Kind = DetectorKind.GW3 Then
                    Dim codes() As String = {"CMS-4", "GW-3(CO)", "GW-3(HS)", "GW-3(OX)", "GW-3(O2)", "GW-3(CX)", "GW-3(C-)"}
                    Dim k As Integer = Array.IndexOf(codes, Model.ToUpper())
                    Return If(k < 0, 1, k).ToString("00")
                End If
                Return "01"
            Case "IN,R" : Return Serial
            Case "IN,W"
                Serial = data.PadRight(20).Substring(0, 20) : Return data
            Case "HN,R" : Return ManufactureNo
            Case "HN,W"
                ManufactureNo = data.PadRight(20).Substring(0, 20) : Return data
            Case "XS,R", "XZ,R"
                Dim ids As Dictionary(Of String, String) = If(cmd = "XS", m_StationIds, m_UserIds)
                Dim v As String = Nothing
                If Not ids.TryGetValue(req.Param, v) Then v = If(req.Param = "**", If(cmd = "XS", "STATION", "USER"), "")
                Return req.Param & "," & v.PadRight(16).Substring(0, 16)
            Case "XS,W", "XZ,W"
                Dim ids As Dictionary(Of String, String) = If(cmd = "XS", m_StationIds, m_UserIds)
                ids(req.Param) = If(data.Length > 3, data.Substring(3), "")
                Return data
            Case "HC,R" : Return DeviceNow.ToString("yyMMddHHmmss")
            Case "HC,W"
                Dim t As Date
                If Date.TryParseExact(data, "yyMMddHHmmss", Nothing, Globalization.DateTimeStyles.None, t) Then m_ClockOffset = t - Now
                Return data
            Case "CP,R" : Return st.FlowThreshold
            Case "DN,R" : Return DensityText(st)
            Case "HA,R"
                If Kind = DetectorKind.GXForce OrElse Kind = DetectorKind.Ghost Then
                    ' 22 (GX-Force) / 23 (GX-6100 family) channels as hex Singles; ch1 = pump pressure
                    ' (drops while the station sucks gas), ch8 = base flow.
                    Dim ch(22) As String
                    For i As Integer = 0 To 22
                        ch(i) = SingleHex(100)
                    Next
                    ch(0) = SingleHex(3.9F)
                    ch(8) = SingleHex(1000)
                    ch(1) = SingleHex(If(st.Pumping, 300.0F, 1000.0F))
                    Return String.Join(",", ch)
                End If
                ' ch0 = battery (CShort("&H"&ch0)*2 must be >= 2202).
                Return "1000,0800,0800,0800,0800,0800,0800,0800,0800,0800"
            Case "GJ,R"
                If Kind <> DetectorKind.Ghost Then Return GasTableText()
                ' GX-6100 family: 7 channels of 56 chars: nnn name(10) fullscale hi/lo(8+8)
                ' resolution hi/lo(8+8) unit hi/lo(4+4) double-range(1) sensor type(2 hex).
                Dim blocks As New List(Of String)
                For i As Integer = 0 To 6
                    Dim g As Gas = GasAt(i)
                    If g Is Nothing Then
                        blocks.Add("000" & "---".PadRight(10) & "       0       0" & "0       0       " & New String(" "c, 8) & "000")
                    Else
                        ' left-aligned: the code also reads the first 4 resolution characters as a number
                        Dim res As String = If(g.Digits = 0, "1", "0." & New String("0"c, g.Digits - 1) & "1").PadRight(8)
                        blocks.Add((i + 1).ToString("000") & g.Name.PadRight(10) & g.Format(g.FullScale) & g.Format(g.FullScale) & res & res & g.Unit.PadRight(4) & g.Unit.PadRight(4) & "0" & (i + 1).ToString("X2"))
                    End If
                Next
                Return String.Join(",", blocks.ToArray())
            Case "GJ,W"
                Return PerSensor(Function(i) (i + 1).ToString("X2"))
            Case "LI,R"
                If Kind <> DetectorKind.GXForce Then Return NAK   ' no gas tables: the program skips them
                ' gg,tt,nnn,name(10),fullscale(8),resolution(8),unit(4), then the 14 levels of LevelTexts.
                ' Table i+1 of channel i holds the docked gas (as GJ,W reports); the others are unused.
                Dim p() As String = data.Split(","c)
                Dim tbl As String = If(p.Length > 1, p(1), "00")
                Dim ch As Integer = Convert.ToInt32(p(0), 16)
                Dim g As Gas = GasAt(ch)
                If g IsNot Nothing AndAlso Convert.ToInt32(tbl, 16) = ch + 1 Then
                    Return p(0) & "," & tbl & "," & (ch + 1).ToString("000") & "," & g.Name.PadRight(10) & "," & g.Format(g.FullScale) & "," &
                        Resolution(g).PadLeft(8) & "," & g.Unit.PadRight(4) & "," & String.Join(",", LevelTexts(g)) & ","
                End If
                Dim row As String = p(0) & "," & tbl & ",000,**********"
                For i As Integer = 1 To 17
                    row &= ",       0"
                Next
                Return row & ","
            Case "LP,G" : Return req.Param & ",0"
            Case "LP,R" : Return "00"
            Case "SO,R" : Return String.Join("", m_LastCal)
            Case "BO,R" : Return String.Join("", m_LastBump)
            Case "H1,R" : Return String.Join(",", m_CalSdm)
            Case "H3,R" : Return String.Join(",", m_BumpSdm)
            Case "SZ,R" : Return "00000000,00000000,00000000,00000000,00000000,00000000,00000000,00000000,00000000"
            Case "SZ,W"
                ' Zero calibration: only good in clean air (no cylinder gas).
                m_ZeroOk = True
                For i As Integer = 0 To Gases.Count - 1
                    Dim c As Double
                    If st.GasFlowing(Gases(i).Name, c) AndAlso c <> Gases(i).Ambient Then m_ZeroOk = False
                Next
                m_ZeroChecks = 0
                Return ACK
            Case "SZ,C"
                If m_ZeroChecks < 0 Then Return SUBC
                m_ZeroChecks += 1
                If m_ZeroChecks = 1 Then Return SUBC       ' busy once
                Return PerSensor(Function(i) If(m_ZeroOk, ZeroPassChar, ZeroFailChar)).Replace(",", "")
            Case "S2,W"
                ' <station serial 20>,v1,v2.. (8 chars per sensor, ******** = not on this cylinder)
                Dim p() As String = data.Split(","c)
                ReDim m_SpanTarget(SensorCount - 1)
                For i As Integer = 0 To SensorCount - 1
                    m_SpanTarget(i) = If(i + 1 < p.Length, p(i + 1), "********")
                Next
                m_SpanChecks = 0
                Return ACK
            Case "S2,C"
                If m_SpanChecks < 0 Then Return SUBC
                m_SpanChecks += 1
                If m_SpanChecks = 1 Then Return SUBC
                Return SpanResult(st)
            Case "S2,R"
                ' Last span calibration: station serials (20) and values (8), comma separated, in the
                ' order each model reads them (GX-Force: s,v,v,s,v,s,v,v,s,v,v,v; GW3/Welretro: s,v,v,s,v,v,v,v).
                Dim sno As String = st.Serial.PadRight(20).Substring(0, 20)
                Dim pattern As String = If(Kind = DetectorKind.GXForce, "svvsvsvvsvvv", "svvsvvvv")
                Dim parts As New List(Of String)
                For Each c As Char In pattern
                    parts.Add(If(c = "s"c, sno, "00000000"))
                Next
                Return String.Join(",", parts.ToArray())
            Case "D3,W"
                ' Fast-bump record: <station serial 20>,... ; the detector stamps its last bump.
                Dim p() As String = data.Split(","c)
                For i As Integer = 0 To SensorCount - 1
                    Dim v As Double = Concentration(st, i)
                    Dim g As Gas = GasAt(i)
                    Dim txt As String = If(g Is Nothing, "00000000", g.Format(v))
                    m_LastBump(i) = DeviceNow.ToString("yyMMddHHmmss") & "," & txt & "," & txt & ","
                    m_BumpSdm(i) = p(0).PadRight(20).Substring(0, 20)
                Next
                Return DeviceNow.ToString("yyMMddHHmmss")
            Case "XC,W"
                m_PowerEvents.Clear() : m_Flash = Nothing
                Return ACK
            Case "XC,C"
                Return ACK
            Case "RO,W"
                PowerOff()
                Return ACK
            Case "DW,W", "DW,C", "FB,W", "FB,R", "AJ,W"
                Return ACK
            Case "RM,S"
                ' Alarm test: 1,1,.. sounds the buzzer and lights the LEDs (seen by the station's HA).
                st.AlarmTest = data.StartsWith("1,1")
                Return data
            Case "RM,E"
                st.AlarmTest = False
                Return ACK
            Case "EP,R"
                rawReply = FlashBlock(req)
                Return Nothing
            Case "VP,R" : Return "V1.00"
            Case "VS,R", "VT,R", "VV,R" : Return "1A2B"
            Case "VQ,R" : Return "V1.00            "
            Case "VN,R" : Return "V1.00   "
            Case "VL,R" : Return "V1.00"
            Case "PS,R" : Return PerSensor(Function(i) "260101")
            Case "W9,R" : Return "260101,260101,260101,260101,260101,260101"
        End Select

        ' Per-gas settings of the GX-Force (index nn): nn,value,value,...
        ' Unwritten ones give the gas table's levels: A7 warn..twa, B9/B8/B7 alarm/STEL/TWA limits, SA
        ' auto-calibration value, S4 calibration limits.
        If Kind = DetectorKind.GXForce AndAlso s = "R" AndAlso (cmd = "A7" OrElse cmd = "B9" OrElse cmd = "B8" OrElse cmd = "B7" OrElse cmd = "SA" OrElse cmd = "S4") Then
            Dim key As String = cmd & "," & req.Param
            If m_Store.ContainsKey(key) Then Return m_Store(key)
            Dim g As Gas = GasAt(CInt(Val(req.Param)))
            If g Is Nothing Then Return req.Param & ",       0,       0,       0,       0,       0"
            Dim lv() As String = LevelTexts(g)
            Select Case cmd
                Case "A7" : Return req.Param & "," & String.Join(",", lv, 0, 5)
                Case "SA" : Return req.Param & "," & lv(5)
                Case "B9" : Return req.Param & "," & lv(6) & "," & lv(7)
                Case "B8" : Return req.Param & "," & lv(8) & "," & lv(9)
                Case "B7" : Return req.Param & "," & lv(10) & "," & lv(11)
                Case Else : Return req.Param & "," & lv(12) & "," & lv(13)
            End Select
        End If
        ' Per-sensor settings of GW3/Welretro with a 0/1 parameter: p,v1,v2
        If (Kind = DetectorKind.GW3 OrElse Kind = DetectorKind.Welretro) AndAlso s = "R" AndAlso (cmd = "B9" OrElse cmd = "B8" OrElse cmd = "B7" OrElse cmd = "S4" OrElse cmd = "TT") Then
            Dim key As String = cmd & "," & req.Param
            If m_Store.ContainsKey(key) Then Return m_Store(key)
            Return req.Param & "," & PerSensor(Function(i) "       0")
        End If

        ' Everything else: a write is kept (under the command, or command+index for indexed ones) and
        ' echoed; a read gives back what was written, else a default in the read's layout.
        Dim indexed As Boolean = (cmd = "A7" OrElse cmd = "B9" OrElse cmd = "B8" OrElse cmd = "B7" OrElse cmd = "SA" OrElse cmd = "S4" OrElse cmd = "TT" OrElse cmd = "V0" OrElse cmd = "GL") _
            AndAlso (Kind = DetectorKind.GXForce OrElse s = "W" OrElse req.Param.Length <= 2)
        Dim storeKey As String = If(indexed, cmd & "," & req.Param, cmd)
        If s = "W" Then
            ' A -04 detector keeps its auto-calibration values in 8-wide fields: a no-value field is "********".
            If Kind = DetectorKind.Welretro AndAlso cmd = "SA" Then
                data = String.Join(",", Array.ConvertAll(data.Split(","c), Function(f) If(f <> "" AndAlso f.Trim("*"c) = "", New String("*"c, 8), f)))
            End If
            m_Store(storeKey) = data
            Return data
        End If
        If s = "R" Then
            If m_Store.ContainsKey(storeKey) Then Return m_Store(storeKey)
            Return DefaultRead(cmd, req.Param)
        End If
        Return ACK
    End Function

    ' n copies of text, comma separated.
    Private Shared Function Repeat(ByVal text As String, ByVal n As Integer) As String
        Dim parts As New List(Of String)
        For i As Integer = 1 To n
            parts.Add(text)
        Next
        Return String.Join(",", parts.ToArray())
    End Function

    ' Defaults for reads nobody has written yet, in the layout the program's device classes parse.
    Private Function DefaultRead(ByVal cmd As String, ByVal param As String) As String
        Select Case cmd
            Case "A1", "A2", "A3", "AS", "AW", "SA" : Return PerSensor(Function(i) "       0")
            Case "LQ", "US", "UZ" : Return "0,0,0,0,0,0,0,0"     ' GXForce reads one more than its sensors
            Case "V0" : Return param & "," & New String(" "c, 30)
            Case "BU" : Return "1E,1E,5A,0"
            Case "MR" : Return "001E,0,0"
            Case "XB" : Return "0,00"
            Case "OI", "B0" : Return "0,0"
            Case "WB" : Return "0,0,0"
            Case "MO", "MP" : Return "0,0000"
            Case "XP" : Return "030"
            Case "XT" : Return "0A"
            Case "MZ" : Return "00000"
            Case "BS" : Return "SPE0000001"
            Case "SC", "BK" : Return "001E"
        End Select
        ' Digits only: fits every fixed-offset read of single digits / hex / fixed-width text.
        Return New String("0"c, 200)
    End Function

    ' S2,C: a sensor passes when the gas it is fed now is the calibration value the PC sent.
    Private Function SpanResult(ByVal st As Station) As String
        Dim r As String = ""
        For i As Integer = 0 To SensorCount - 1
            Dim target As String = If(m_SpanTarget Is Nothing OrElse i >= m_SpanTarget.Length, "********", m_SpanTarget(i).Trim())
            Dim g As Gas = GasAt(i)
            If g Is Nothing OrElse target.StartsWith("*") OrElse target = "" Then
                r &= SpanPassChar
                Continue For
            End If
            Dim want As Double = g.Parse(target.Replace("+", ""))
            Dim have As Double = Concentration(st, i)
            Dim ok As Boolean = Math.Abs(have - want) <= Math.Max(Math.Abs(want) * 0.1, 0.0001) AndAlso have <> g.Ambient
            If ok Then
                m_LastCal(i) = DeviceNow.ToString("yyMMddHHmmss") & "," & g.Format(have * 0.95) & "," & g.Format(have) & ","
                m_CalSdm(i) = st.Serial.PadRight(20).Substring(0, 20)
                m_Flash = Nothing
            End If
            r &= If(ok, SpanPassChar, SpanFailChar)
        Next
        Return r
    End Function
End Class
