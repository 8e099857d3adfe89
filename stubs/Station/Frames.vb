' Stand-in for a docking station: the frame format of DockingE2's serial/LAN protocol
' (as BaseCommunication builds and checks them): STX 00 ch K1K2 , S , data ETX sum EOT, sum = -(bytes STX..ETX) And &HFF.
' Text is Latin-1 so every byte 0-255 is one character (binary log blocks included).
Imports System.Text

Public Module Frames
    Public Const STX As Char = ChrW(2)
    Public Const ETX As Char = ChrW(3)
    Public Const EOT As Char = ChrW(4)
    Public Const ACK As Char = ChrW(6)
    Public Const NAK As Char = ChrW(&H15)
    Public Const SUBC As Char = ChrW(&H1A)

    Public ReadOnly Latin1 As Encoding = Encoding.GetEncoding(28591)

    Public Function CalculateSum(ByVal frameThroughEtx As String) As String
        Dim sum As Integer = 0
        For Each c As Char In frameThroughEtx
            sum += AscW(c)
        Next
        Return ((-sum) And &HFF).ToString("X2")
    End Function

    ' A whole frame: STX 00 ch cmd , sub , data ETX sum EOT.
    Public Function BuildFrame(ByVal ch As String, ByVal cmd As String, ByVal subCmd As String, ByVal data As String) As String
        Dim body As String = STX & "00" & ch & cmd & "," & subCmd & "," & data & ETX
        Return body & CalculateSum(body) & EOT
    End Function

    ' One request taken apart. Returns False when the text is not a frame.
    Public Class Request
        Public Channel As String
        Public Command As String
        Public SubCommand As String
        Public Data As String

        Public Shared Function Parse(ByVal frame As String, ByRef req As Request) As Boolean
            req = Nothing
            Dim s As Integer = frame.IndexOf(STX)
            If s < 0 Then Return False
            frame = frame.Substring(s)
            Dim e As Integer = frame.IndexOf(ETX)
            If e < 10 OrElse frame.Length < 10 OrElse frame(7) <> ","c OrElse frame(9) <> ","c Then Return False
            req = New Request
            req.Channel = frame.Substring(3, 2)
            req.Command = frame.Substring(5, 2)
            req.SubCommand = frame.Substring(8, 1)
            req.Data = frame.Substring(10, e - 10)
            Return True
        End Function

        ' The first comma field of the data (the index/parameter of indexed commands).
        Public ReadOnly Property Param As String
            Get
                Dim i As Integer = Data.IndexOf(","c)
                If i < 0 Then Return Data
                Return Data.Substring(0, i)
            End Get
        End Property
    End Class

    Public Function Field(ByVal text As String, ByVal index As Integer) As String
        Dim f() As String = text.Split(","c)
        If index < f.Length Then Return f(index)
        Return ""
    End Function
End Module
