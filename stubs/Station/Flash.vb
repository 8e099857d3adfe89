' Stand-in for a detector's log flash (part of Detector, see Detector.vb): the image that EP,R reads block by block.

Partial Public Class Detector
    ' The flash image: power on/off records at the start of the power area (PROTOCOL.md §2.7),
    ' the rest erased (0xFF). Rebuilt when the events change; log clear empties it.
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
        If Kind = DetectorKind.Ghost Then
            If Model = "EAGLE3" Then AddEagleRecords(img) Else AddGhostRecords(img)
        End If
        m_Flash = img
        Return img
    End Function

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
