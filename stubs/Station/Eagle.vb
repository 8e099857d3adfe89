' Stand-in for the EAGLE3's own answers where they differ from the GX-6100 family (part of Detector, see Detector.vb).

Partial Public Class Detector
    ' The EAGLE3's answer to a request, or Nothing where it answers as the GX-6100 family does
    ' (as the program's EAGLE3 class parses it): 7 channels, a level is a range character then the value.
    Private Function EagleAnswer(ByVal req As Request) As String
        If req.SubCommand <> "R" Then Return Nothing
        Select Case req.Command
            Case "GJ"
                ' Index of the first channel, then 7 channels of 56 chars: nnn name(10) fullscale hi/lo(8+8)
                ' resolution hi/lo(8+8) unit hi/lo(4+4) double-range(1) sensor type(2).
                Dim blocks As New List(Of String)
                blocks.Add("0")
                For i As Integer = 0 To 6
                    Dim g As Gas = GasAt(i)
                    If g Is Nothing Then
                        blocks.Add("000" & "---".PadRight(10) & "       0       0" & "0       0       " & New String(" "c, 8) & "000")
                    Else
                        Dim res As String = If(g.Digits = 0, "1", "0." & New String("0"c, g.Digits - 1) & "1").PadRight(8)
                        blocks.Add((i + 1).ToString("000") & g.Name.PadRight(10) & g.Format(g.FullScale) & g.Format(g.FullScale) & res & res & g.Unit.PadRight(4) & g.Unit.PadRight(4) & "0" & (i + 1).ToString("00"))
                    End If
                Next
                Return String.Join(",", blocks.ToArray())
            Case "SO", "BO"
                ' Unit, then per channel the last calibration / bump: date, before, after for both ranges.
                Dim recs() As String = If(req.Command = "SO", m_LastCal, m_LastBump)
                Dim parts As New List(Of String)
                parts.Add("0")
                For i As Integer = 0 To 6
                    Dim f() As String = If(i < recs.Length, recs(i).Split(","c), New String() {"000000000000", "0", "0"})
                    Dim rec As String = f(0) & ",0" & f(1).Trim().PadLeft(7) & ",0" & f(2).Trim().PadLeft(7)
                    parts.Add(rec & "," & rec)
                Next
                Return String.Join(",", parts.ToArray())
            Case "L9"
                ' Gas table of a channel (gg,nnnn): its entry 0 is the channel's gas; no further entries.
                Dim p() As String = req.Data.Split(","c)
                Dim ch As Integer = CInt(p(0))
                If p.Length < 2 OrElse Convert.ToInt32(p(1), 16) <> 0 OrElse GasAt(ch) Is Nothing Then Return NAK
                Return p(0) & "," & p(1) & "," & (ch + 1).ToString("000") & "," & GasAt(ch).Name & ",00000000,00000000,00000000"
        End Select
        Return Nothing
    End Function
End Class
