' Stand-in for the EAGLE3's own answers where they differ from the GX-6100 family (part of Detector, see Detector.vb).

Partial Public Class Detector
    ' The EAGLE3's answer to a request, or Nothing where it answers as the GX-6100 family does.
    Private Function EagleAnswer(ByVal req As Request) As String
        Return Nothing
    End Function
End Class
