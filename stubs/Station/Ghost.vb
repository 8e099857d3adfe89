' Stand-in for the GX-6100 family's own answers and log records (part of Detector, see Detector.vb).

Partial Public Class Detector
    ' GX-6100 family reads that the program splits on commas or reads digit by digit (GX6100,
    ' NineK and EAGLE3 classes): 7 channels; a level is a range character then the value ("0" & "      0").
    Private Function GhostRead(ByVal cmd As String, ByVal param As String) As String
        Const Level As String = "0      0"
        Select Case cmd
            Case "UZ", "US", "LQ", "I2" : Return "0000000"
            Case "A7" : Return param & "," & Repeat(Level, 5)
            Case "A3" : Return "0," & Repeat(Level, 5)
            Case "B9", "S4" : Return param & "," & Level & "," & Level
            Case "SA" : Return param & "," & Level
            Case "A4" : Return Level & "," & Level
            Case "VQ" : Return "V1.00,1A2B,V1.00"
            Case "LY" : Return "0000000,0000000"
            Case "SO", "BO"
                Dim d As String = Now.AddDays(-7).ToString("yyMMdd") & "090000"
                Return Repeat(d & "," & Level & "," & Level, 7)
            Case "MR" : Return "001E,0,0,0000000"
            Case "AN" : Return "0,0,00,00,00"
            Case "M9" : Return "0,0,0"
            Case "UG" : Return "0,0,0,0,0,0,0"
            Case "PS" : Return Repeat("260101", 7)
            Case "IG"
                Dim names As String = param
                For i As Integer = 0 To 6
                    names &= "," & If(GasAt(i) Is Nothing, "", GasAt(i).Name)
                Next
                Return names
        End Select
        Return Nothing
    End Function

    ' The GX-6100 family's log flash (Flash.vb): the sensors' last bump test (BO,R) as a page of the calibration
    ' area &H80000, as GX6100.CalibrationHistoryFileRead reads it: a log header of its date (FlashHeader), 2 bytes,
    ' then per sensor &H70 + sensor, the value after, the value before, the judge (1 = pass) and the sign.
    Private Sub AddGhostRecords(ByVal img() As Byte)
        Dim d As Date = Date.ParseExact(m_LastBump(0).Substring(0, 12), "yyMMddHHmmss", Globalization.CultureInfo.InvariantCulture)
        Dim p As Integer = FlashHeader(img, &H80000, 1, &H40, 0, d, 0)
        img(p) = 0 : img(p + 1) = 0 : p += 2
        For j As Integer = 0 To Gases.Count - 1
            Dim f() As String = m_LastBump(j).Split(","c)
            img(p) = CByte(&H70 + j)
            FlashWord(img, p + 1, FlashCode(Gases(j), Gases(j).Parse(f(2))))
            FlashWord(img, p + 3, FlashCode(Gases(j), Gases(j).Parse(f(1))))
            img(p + 5) = 1 : img(p + 6) = 0
            p += 7
        Next
    End Sub
End Class
