' Stand-in for a docking station (SDM-BASE, channel 01 of the frames): identification, LEDs,
' pump/valve (BP), solenoids (SV), inlets (IC), cylinders (CY/CG/CZ), sensor use (LZ), settings kept and
' read back. Channel 02 is forwarded to the docked detector (Detector.vb). For a GhostSDM model
' (GX-6100, 9000Series, EAGLE3) there is no station: the detector answers the identification itself.
Imports System.Globalization

Public Class Station
    Public StationModel As String       ' SDM-Force, SDM-04, SDM-GW3 ...
    Public Serial As String             ' 20 chars
    Public Detector As Detector         ' Nothing = nothing docked
    Public Docked As Boolean = True     ' False = detector taken out
    Public PoweredOff As Boolean        ' station switched off (RO,W on channel 01): silent until "in"
    Public NoGas As Boolean             ' cylinders empty: valves open but nothing flows
    Public NoFlow As Boolean            ' pump runs but the flow meter reads 0 (blocked line)
    Public FlowThreshold As String = "0200"

    Private m_Store As New Dictionary(Of String, String)
    Private m_Leds As New Dictionary(Of String, String)
    Private m_Pump As String = "0"
    Private m_Valve As Integer = 0
    Private m_Inlets() As String = {"01", "02", "03", "00"}
    Private m_Cylinders As New Dictionary(Of String, String)   ' "nn" -> CY record (nn,<name>,...)
    Private m_CylGas As New Dictionary(Of String, String)      ' "cc,gg" -> CG record
    Private m_CylValid As New Dictionary(Of String, Boolean)   ' "cc" -> usable for tests (CY,Y valid flag)
    Private m_UseFlags As String = "01,01,01,01"
    Private m_ClockOffset As TimeSpan = TimeSpan.Zero
    Public AlarmTest As Boolean       ' detector buzzer/LEDs on (alarm check): the station's sensors see it

    Public Sub New(ByVal serial As String)
        Me.Serial = serial.PadRight(20).Substring(0, 20)
        ' Cylinder 01: 4-gas mix, 02: CO, 03: nothing defined; 04..12 unused.
        For c As Integer = 1 To 12
            Dim nn As String = c.ToString("00")
            Dim name As String = If(c = 1, "MIX4", If(c = 2, "CO200", If(c = 3, "EMPTY", "")))
            Dim valid As String = If(c <= 3, "1", "0")
            m_CylValid(nn) = (c <= 3)
            m_Cylinders(nn) = nn & "," & name.PadRight(10) & ",PN" & nn & "    ,SN" & nn & "    ,0271231," & valid & "," & valid & ",010,010,030,030,010,010,0,000,000"
            For g As Integer = 1 To 6
                m_CylGas(nn & "," & g.ToString("00")) = nn & "," & g.ToString("00") & "," & New String("*"c, 10) & "," & "0".PadRight(10) & ",****,000"
            Next
        Next
        SetCylGas("01", "01", "CH4", "50", "%LEL")
        SetCylGas("01", "02", "O2", "12.0", "vol%")
        SetCylGas("01", "03", "H2S", "25.0", "ppm")
        SetCylGas("01", "04", "CO", "50", "ppm")
        SetCylGas("02", "01", "CO", "200", "ppm")
    End Sub

    Private Sub SetCylGas(ByVal cc As String, ByVal gg As String, ByVal name As String, ByVal conc As String, ByVal unit As String)
        m_CylGas(cc & "," & gg) = cc & "," & gg & "," & name.PadRight(10) & "," & conc.PadRight(10) & "," & unit.PadRight(4) & ",030"
    End Sub

    ' The detector the PC can talk to (docked and switched on).
    Public ReadOnly Property ActiveDetector As Detector
        Get
            If Docked AndAlso Detector IsNot Nothing AndAlso Detector.PoweredOn Then Return Detector
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property IsGhost As Boolean
        Get
            Return Detector IsNot Nothing AndAlso Detector.Kind = DetectorKind.Ghost
        End Get
    End Property

    Public ReadOnly Property Pumping As Boolean
        Get
            Return m_Pump = "1" AndAlso Not NoFlow
        End Get
    End Property

    ' Is gas `name` reaching the detector now (pump on, a solenoid open, its inlet's cylinder holds it)?
    Public Function GasFlowing(ByVal name As String, ByRef conc As Double) As Boolean
        conc = 0
        If Not Pumping OrElse m_Valve < 1 OrElse m_Valve > 4 OrElse NoGas Then Return False
        Dim cyl As String = m_Inlets(m_Valve - 1)
        For g As Integer = 1 To 6
            Dim rec As String = Nothing
            If Not m_CylGas.TryGetValue(cyl & "," & g.ToString("00"), rec) Then Continue For
            Dim f() As String = rec.Split(","c)
            If f.Length >= 4 AndAlso f(2).Trim().ToUpper() = name.ToUpper() Then
                Return Double.TryParse(f(3).Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, conc)
            End If
        Next
        Return False
    End Function

    ' The model the station reports as docked.
    Private ReadOnly Property DockedModel As String
        Get
            Dim d As Detector = ActiveDetector
            If d Is Nothing Then Return "NOTUSED"
            If d.Kind = DetectorKind.GW3 Then Return "GW-3"
            Return d.Model
        End Get
    End Property

    ' CZ,R: order digit per sensor + one record per sensor: name(10) conc(8) unit(4) point(1) cyl(2).
    ' A sensor is tested with the first inlet whose cylinder holds its gas.
    Private Function CylinderOrderText() As String
        Dim order As String = ""
        Dim recs As New List(Of String)
        Dim d As Detector = ActiveDetector
        Dim steps As New List(Of String)
        Dim useFlags() As String = m_UseFlags.Split(","c)
        For i As Integer = 0 To 11
            Dim g As Gas = If(d Is Nothing, Nothing, d.GasAt(i))
            Dim rec As String = New String("*"c, 23) & "**"
            Dim stepNo As Integer = 0
            Dim used As Boolean = i < useFlags.Length AndAlso useFlags(i).Trim().TrimStart("0"c) <> ""
            If g IsNot Nothing AndAlso used Then
                For inlet As Integer = 0 To 3
                    Dim cyl As String = m_Inlets(inlet)
                    If Not m_CylValid.ContainsKey(cyl) OrElse Not m_CylValid(cyl) Then Continue For
                    Dim found As String = Nothing
                    For gg As Integer = 1 To 6
                        Dim r As String = Nothing
                        If m_CylGas.TryGetValue(cyl & "," & gg.ToString("00"), r) AndAlso r.Split(","c)(2).Trim().ToUpper() = g.Name.ToUpper() Then found = r
                    Next
                    If found IsNot Nothing Then
                        Dim f() As String = found.Split(","c)
                        Dim v As Double
                        Double.TryParse(f(3).Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, v)
                        Dim conc As Long = CLng(Math.Round(v * Math.Pow(10, g.Digits)))
                        rec = g.Name.PadRight(10) & conc.ToString().PadLeft(8) & g.Unit.PadRight(4) & g.Digits.ToString() & cyl
                        If Not steps.Contains(cyl) Then steps.Add(cyl)
                        stepNo = steps.IndexOf(cyl) + 1
                        Exit For
                    End If
                Next
            End If
            If d IsNot Nothing AndAlso i < d.SensorCount Then order &= Hex(stepNo)
            recs.Add(rec)
        Next
        If order = "" Then order = "0"
        Return order & "," & String.Join(",", recs.ToArray())
    End Function

    Private Function StationNow() As Date
        Return Now + m_ClockOffset
    End Function

    ' Station A/D channels: ch0..ch10 decimal, field 11 = cover/lever (0001 = closed). During the alarm
    ' check (RM,S,1,1,..) the photo sensors (ch8-10) and the buzzer microphone (ch6) rise.
    Private Function ADText() As String
        Dim ch(11) As String
        For i As Integer = 0 To 10
            ch(i) = "0100"
        Next
        If AlarmTest Then
            ch(6) = "0900" : ch(8) = "0900" : ch(9) = "0900" : ch(10) = "0900"
        End If
        ch(11) = "0001"
        Return String.Join(",", ch)
    End Function

    ' Answers one request. Returns the whole reply frame, or Nothing for no answer.
    Public Function Handle(ByVal req As Request) As String
        If PoweredOff Then Return Nothing
        If req.Channel = "02" Then
            Dim d As Detector = ActiveDetector
            If d Is Nothing Then Return BuildFrame("02", req.Command, req.SubCommand, NAK)
            Dim raw As String = Nothing
            Dim data As String = d.Handle(Me, req, raw)
            If raw IsNot Nothing Then Return raw
            Return BuildFrame("02", req.Command, req.SubCommand, data)
        End If
        Dim reply As String = StationData(req)
        If reply Is Nothing Then Return Nothing
        Return BuildFrame(req.Channel, req.Command, req.SubCommand, reply)
    End Function

    Private Function StationData(ByVal req As Request) As String
        Dim cmd As String = req.Command
        Dim s As String = req.SubCommand
        Dim data As String = req.Data
        Dim p As String = req.Param

        If IsGhost Then
            ' Direct link: the detector itself answers the identification; the "station" commands of
            ' GhostSDM are stubs, only BP comes through.
            If Not Docked Then Return Nothing
            If cmd = "RC" OrElse cmd = "R2" Then Return Detector.Model
        End If

        Select Case cmd & "," & s
            Case "RC,R", "R2,R" : Return "SDM-BASE," & StationModel & "," & DockedModel
            Case "PC,S", "PC,E", "EX,W", "RS,W", "RO,W", "CY,Z", "CZ,S", "CZ,E", "LZ,W", "JB,S", "JB,E", "EO,W", "RM,E", "BU,W", "SK,W"
                If cmd = "LZ" Then m_UseFlags = data
                If cmd = "RM" Then AlarmTest = False
                If cmd = "RO" AndAlso Not IsGhost Then PoweredOff = True
                Return ACK
            Case "RM,S"
                AlarmTest = data.StartsWith("1,1")
                Return data
            Case "RK,R" : Return If(m_Leds.ContainsKey(p), m_Leds(p), "0")
            Case "RK,W"
                m_Leds(p) = Field(data, 1)
                Return data
            Case "VP,R" : Return "V1.00,V1.00"
            Case "VS,R" : Return "1A2B,3C4D"
            Case "HN,R" : Return "0," & ("M" & Serial).PadRight(20).Substring(0, 20)
            Case "IN,R" : Return "0," & Serial
            Case "IN,W"
                Serial = If(data.Length > 2, data.Substring(2), "").PadRight(20).Substring(0, 20)
                Return data
            Case "HC,R" : Return StationNow.ToString("yyMMddHHmmss")
            Case "HC,W"
                Dim t As Date
                If Date.TryParseExact(data, "yyMMddHHmmss", Nothing, DateTimeStyles.None, t) Then m_ClockOffset = t - Now
                Return data
            Case "EX,R" : Return "PC MODE"
            Case "BP,R" : Return m_Pump
            Case "BP,W"
                m_Pump = If(data.StartsWith("1"), "1", "0")
                Return data
            Case "SV,R" : Return m_Valve.ToString()
            Case "SV,W"
                Integer.TryParse(data, m_Valve)
                Return data
            Case "CP,R" : Return FlowThreshold
            Case "CP,W"
                FlowThreshold = data.PadLeft(4, "0"c).Substring(0, 4)
                Return data
            Case "DD,R" : Return If(Pumping, "0500", "0000")
            Case "HA,R" : Return ADText()
            Case "JB,R" : Return "0,0000"
            Case "KY,R" : Return "00"
            Case "TD,R" : Return "0000,00000000"
            Case "UV,R" : Return "3"
            Case "DB,S" : Return "3,0F"
            Case "TH,R" : Return "25,50"
            Case "II,R" : Return "3"
            Case "IC,R"
                Dim n As Integer
                Integer.TryParse(p, n)
                If n < 1 OrElse n > 4 Then n = 1
                Return n.ToString() & "," & m_Inlets(n - 1)
            Case "IC,W"
                Dim n As Integer
                Integer.TryParse(p, n)
                If n >= 1 AndAlso n <= 4 Then m_Inlets(n - 1) = Field(data, 1).PadLeft(2, "0"c)
                Return data
            Case "CY,R" : Return If(m_Cylinders.ContainsKey(p), m_Cylinders(p), p & ",,,,0000000,0,0,000,000,000,000,000,000,0,000,000")
            Case "CY,W"
                m_Cylinders(p) = data
                Return p & "," & ACK
            Case "CY,Y"
                ' The PC's cylinder for the coming test: nn,valid,realgas,SH,upper,lower, then six
                ' gases of name(10),conc(10),unit(4). They replace the station's gases of that cylinder.
                Dim f() As String = data.Split(","c)
                m_CylValid(p) = Field(data, 1).Trim() = "1"
                For g As Integer = 0 To 5
                    Dim k As Integer = 6 + g * 3
                    If k + 2 >= f.Length Then Exit For
                    Dim gg As String = (g + 1).ToString("00")
                    Dim name As String = f(k).Trim()
                    If name = "" OrElse name = "---" Then
                        m_CylGas(p & "," & gg) = p & "," & gg & "," & New String("*"c, 10) & "," & "0".PadRight(10) & ",****,000"
                    Else
                        SetCylGas(p, gg, name, f(k + 1).Trim(), f(k + 2).Trim())
                    End If
                Next
                Return p & "," & ACK
            Case "CG,R"
                Dim key As String = p & "," & Field(data, 1)
                Return If(m_CylGas.ContainsKey(key), m_CylGas(key), key & ",**********,0         ,****,000")
            Case "CG,W"
                Dim key As String = p & "," & Field(data, 1)
                m_CylGas(key) = data
                Return key & "," & ACK
            Case "CZ,R" : Return CylinderOrderText()
            Case "LZ,R" : Return m_UseFlags
            Case "GL,R"
                If m_Store.ContainsKey("GL," & p) Then Return m_Store("GL," & p)
                Return p & ",00," & New String("*"c, 10) & ",****,100,00000000,100"
            Case "X1,R"
                If m_Store.ContainsKey("X1," & p) Then Return m_Store("X1," & p)
                Return p & "," & New String(" "c, 128)
        End Select

        ' Other station settings: a write is kept (indexed ones by their index) and echoed; a read returns
        ' the last write, else a default in the read's layout (as SDMBASE parses it).
        Dim indexed As Boolean = (cmd = "GL" OrElse cmd = "X1")
        Dim storeKey As String = If(indexed, cmd & "," & p, cmd)
        If s = "W" Then
            m_Store(storeKey) = data
            Return data
        End If
        If s = "R" Then
            If m_Store.ContainsKey(storeKey) Then Return m_Store(storeKey)
            Select Case cmd
                Case "D0" : Return "0100,0100,0100,0100"
                Case "PS", "PZ" : Return "0000"
                Case "AL" : Return "0064,0064,0064"
                Case "AS", "DF", "MD", "CE", "CA", "UW", "DH" : Return "0"
                Case "AT" : Return "00,00"
                Case "AW" : Return "0,0,0,0,0,0,0"
                Case "BU" : Return "030,030,030,30,0,0,0,0,0"
                Case "DC", "EJ", "UL" : Return "00"
                Case "LC", "PO" : Return "00000"
                Case "MP" : Return "0,0000"
                Case "SK" : Return "030,030,030,0,0,0,0,0"
                Case "IP", "GW" : Return "127,000,000,001"
                Case "SN" : Return "255,255,255,000"
                Case "MA" : Return "00-11-22-33-44-55"
                Case "XR" : Return "0025,127,000,000,001,+0900"
                Case "WN" : Return "0,127,000,000,001,+0900,00,00"
                Case "IW" : Return "0,30,0,30,0,30"
            End Select
            Return New String("0"c, 40)
        End If
        Return ACK
    End Function
End Class
