' Stand-in for a detector's log flash (part of Detector, see Detector.vb): the image that EP,R reads block by block.

Partial Public Class Detector
    ' The flash image: power on/off records at the start of the power area (where the device classes read them), for
    ' the GX-Force also trends, a snapshot and calibration history (AddGXForceRecords), the rest
    ' erased (0xFF). Rebuilt when the events change; log clear empties it.
    Private Function FlashImage() As Byte()
        If m_Flash IsNot Nothing Then Return m_Flash
        Dim img(FlashSize - 1) As Byte
        For i As Integer = 0 To img.Length - 1
            img(i) = &HFF
        Next
        Dim pos As Integer = 0
        For Each ev As KeyValuePair(Of Date, Boolean) In m_PowerEvents
            If pos + PowerRecordSize > &H640 AndAlso Kind = DetectorKind.GW3 Then Exit For
            Dim d As Date = ev.Key
            img(pos) = 0 : img(pos + 1) = 1
            img(pos + 2) = CByte(d.Year - 2000) : img(pos + 3) = CByte(d.Month) : img(pos + 4) = CByte(d.Day)
            img(pos + 5) = CByte(d.Hour) : img(pos + 6) = CByte(d.Minute) : img(pos + 7) = CByte(d.Second)
            img(pos + 8) = If(ev.Value, CByte(1), CByte(0))
            For k As Integer = 9 To PowerRecordSize - 1
                img(pos + k) = 0
            Next
            pos += PowerRecordSize
        Next
        If Kind = DetectorKind.GXForce Then AddGXForceRecords(img)
        If Kind = DetectorKind.Ghost Then
            If Model = "EAGLE3" Then AddEagleRecords(img) Else AddGhostRecords(img)
        End If
        m_Flash = img
        Return img
    End Function

    ' GX-Force areas (the program's GXForce constructor): interval trend slots of 0x100 from 0xA0000, alarm
    ' trend header at 0x20000 with its 720 records of 16 bytes at +0x980, snapshots of 0x100 from 0x4F000,
    ' calibration pages of 0x200 from 0x80000. The trends and the snapshot were logged in the hours before
    ' the first power-on still recorded (none once the log is cleared); the calibration pages hold each
    ' sensor's last calibration (SO,R), one page per date.
    Private Sub AddGXForceRecords(ByVal img() As Byte)
        If m_PowerEvents.Count > 0 Then
            Dim t0 As Date = m_PowerEvents(0).Key
            ' Interval trend, 10 s: header slot, then a slot with 5 samples per gas and the trailer.
            FlashHeader(img, &HA0000, 1, &H40, 10, t0.AddHours(-3), 0)
            Dim p As Integer = &HA0100
            img(p) = &HEE : img(p + 1) = &HEE : p += 2
            For t As Integer = 1 To 5
                For i As Integer = 0 To Gases.Count - 1
                    FlashWord(img, p, FlashCode(Gases(i), Gases(i).Ambient + t * Math.Pow(10, -Gases(i).Digits)))
                    img(p + 2) = CByte(&H80 + i) : img(p + 3) = 1
                    p += 4
                Next
            Next
            ' Trailer: per gas average, maximum + time, minimum + time, sign bits; end tag; last sample time.
            img(p) = &HEE : img(p + 1) = &HEE : img(p + 2) = 0 : img(p + 3) = 0 : p += 4
            For i As Integer = 0 To Gases.Count - 1
                Dim g As Gas = Gases(i)
                img(p) = CByte(&H20 + i)
                FlashWord(img, p + 1, FlashCode(g, g.Ambient + 3 * Math.Pow(10, -g.Digits)))
                FlashWord(img, p + 3, FlashCode(g, g.Ambient + 5 * Math.Pow(10, -g.Digits)))
                FlashDate(img, p + 5, t0.AddHours(-3).AddSeconds(50))
                FlashWord(img, p + 11, FlashCode(g, g.Ambient + Math.Pow(10, -g.Digits)))
                FlashDate(img, p + 13, t0.AddHours(-3).AddSeconds(10))
                img(p + 19) = 0
                p += 20
            Next
            img(p) = &H26
            FlashDate(img, p + 1, t0.AddHours(-3).AddSeconds(50))

            ' Alarm trend no. 0, 1 s: the first gas goes to 60 % of its full scale for a minute from the alarm time.
            FlashHeader(img, &H20000, 0, &H40, 1, t0.AddHours(-2), 0)
            For k As Integer = 0 To 719
                p = &H20980 + k * 16
                img(p) = 0 : img(p + 1) = 0
                For i As Integer = 0 To 4
                    Dim v As Integer = &HFFFF
                    If i < Gases.Count Then
                        v = FlashCode(Gases(i), Gases(i).Ambient)
                        If i = 0 AndAlso k >= 360 AndAlso k < 420 Then v = FlashCode(Gases(i), Gases(i).FullScale * 0.6)
                    End If
                    FlashWord(img, p + 2 + i * 2, v)
                Next
                img(p + 12) = 0 : img(p + 13) = 0 : img(p + 14) = 0 : img(p + 15) = 0
            Next

            ' Snapshot (lunch break 0): header, 2 bytes, per gas value + event, fifth value + sign bits.
            p = FlashHeader(img, &H4F000, 1, &H40, 0, t0.AddHours(-1), 0)
            img(p) = 0 : img(p + 1) = 0 : p += 2
            For i As Integer = 0 To 4
                FlashWord(img, p, If(i < Gases.Count, FlashCode(Gases(i), Gases(i).Ambient), &HFFFF))
                img(p + 2) = 0
                p += 3
            Next
        End If

        ' Calibration history: per page a header of the calibration's date, 2 bytes, then a 7-byte record
        ' per sensor calibrated then: &H60 + sensor, value before, value after, judge, sign.
        Dim page As Integer = &H80000
        Dim done As New List(Of String)
        For i As Integer = 0 To Gases.Count - 1
            Dim stamp As String = m_LastCal(i).Substring(0, 12)
            If done.Contains(stamp) Then Continue For
            done.Add(stamp)
            Dim d As Date = Date.ParseExact(stamp, "yyMMddHHmmss", Globalization.CultureInfo.InvariantCulture)
            Dim p As Integer = FlashHeader(img, page, done.Count, &H40, 0, d, 0)
            img(p) = 0 : img(p + 1) = 0 : p += 2
            For j As Integer = i To Gases.Count - 1
                If Not m_LastCal(j).StartsWith(stamp) Then Continue For
                Dim f() As String = m_LastCal(j).Split(","c)
                img(p) = CByte(&H60 + j)
                FlashWord(img, p + 1, FlashCode(Gases(j), Gases(j).Parse(f(1))))
                FlashWord(img, p + 3, FlashCode(Gases(j), Gases(j).Parse(f(2))))
                img(p + 5) = 0 : img(p + 6) = 0
                p += 7
            Next
            page += &H200
        Next
    End Sub

    ' Log header as GXForce.SetHeader reads it: EE EE, log no., kind, user (16), station (16), 0, serial (20),
    ' interval (s); per gas 28 bytes: tag &H42 + gas, name (10), full scale, resolution, unit << 4 + point,
    ' warning, alarm, STEL, TWA, ratio, third alarm (DDDD = none); end tag &H49, date, lunch break, A1H,
    ' station serial (20). Returns the position after it.
    Private Function FlashHeader(ByVal img() As Byte, ByVal pos As Integer, ByVal logNo As Integer, ByVal kind As Byte, ByVal interval As Integer, ByVal d As Date, ByVal lunch As Byte) As Integer
        Dim user As String = Nothing, station As String = Nothing
        If Not m_UserIds.TryGetValue("**", user) Then user = "USER"
        If Not m_StationIds.TryGetValue("**", station) Then station = "STATION"
        img(pos) = &HEE : img(pos + 1) = &HEE
        FlashWord(img, pos + 2, logNo)
        img(pos + 4) = kind
        FlashText(img, pos + 5, user, 16)
        FlashText(img, pos + 21, station, 16)
        img(pos + 37) = 0
        FlashText(img, pos + 38, Serial, 20)
        FlashWord(img, pos + 58, interval)
        Dim p As Integer = pos + 60
        For i As Integer = 0 To Gases.Count - 1
            Dim g As Gas = Gases(i)
            img(p) = CByte(&H42 + i)
            FlashText(img, p + 1, g.Name, 10)
            FlashWord(img, p + 11, FlashCode(g, g.FullScale))
            FlashWord(img, p + 13, 1)
            img(p + 15) = CByte(Array.IndexOf(New String() {"vol%", "%LEL", "ppm", "ppb", "%"}, g.Unit) * 16 + g.Digits)
            For k As Integer = 16 To 27
                img(p + k) = &HDD
            Next
            p += 28
        Next
        img(p) = &H49
        FlashDate(img, p + 1, d)
        img(p + 7) = lunch : img(p + 8) = 0
        FlashText(img, p + 9, "", 20)
        Return p + 29
    End Function

    ' A value as the flash holds it: in units of the gas's last digit, 16 bits (two's complement).
    Private Shared Function FlashCode(ByVal g As Gas, ByVal v As Double) As Integer
        Return CInt(Math.Round(v * Math.Pow(10, g.Digits))) And &HFFFF
    End Function

    Private Shared Sub FlashWord(ByVal img() As Byte, ByVal pos As Integer, ByVal v As Integer)
        img(pos) = CByte((v >> 8) And &HFF) : img(pos + 1) = CByte(v And &HFF)
    End Sub

    Private Shared Sub FlashDate(ByVal img() As Byte, ByVal pos As Integer, ByVal d As Date)
        img(pos) = CByte(d.Year - 2000) : img(pos + 1) = CByte(d.Month) : img(pos + 2) = CByte(d.Day)
        img(pos + 3) = CByte(d.Hour) : img(pos + 4) = CByte(d.Minute) : img(pos + 5) = CByte(d.Second)
    End Sub

    Private Shared Sub FlashText(ByVal img() As Byte, ByVal pos As Integer, ByVal text As String, ByVal length As Integer)
        Dim t As String = text.PadRight(length).Substring(0, length)
        For k As Integer = 0 To length - 1
            img(pos + k) = CByte(AscW(t(k)) And &HFF)
        Next
    End Sub

    ' The GX-6100 family's own log records (Ghost.vb) and the EAGLE3's (Eagle.vb), where they write any.
    Partial Private Sub AddGhostRecords(ByVal img() As Byte)
    End Sub

    Partial Private Sub AddEagleRecords(ByVal img() As Byte)
    End Sub

    ' EP,R,<block hex>: header + block bytes + ETX + sum + EOT, of exactly the length the model's code reads.
    Private Function FlashBlock(ByVal req As Request) As String
        Dim blk As Integer = 0
        Try
            blk = Convert.ToInt32(req.Param, 16)
        Catch
        End Try
        Dim img() As Byte = FlashImage()
        Dim start As Integer = blk * BlockSize
        Dim sb As New Text.StringBuilder
        For i As Integer = 0 To BlockSize - 1
            sb.Append(If(start + i < img.Length, ChrW(img(start + i)), ChrW(&HFF)))
        Next
        Dim head As String = STX & "0002EP,R," & If(ShortEpHeader, "", req.Param.PadLeft(4, "0"c) & ",")
        Dim body As String = head & sb.ToString() & ETX
        Return body & CalculateSum(body) & EOT
    End Function
End Class
