Option Explicit On

''' <summary>
''' Single values as the detectors send them: eight hex digits of the IEEE 754 bit pattern,
''' most significant first ("3F800000" is 1.0).
''' </summary>
Public Module modHexSingle

    Public Function Hex2Single(ByVal hex As String) As Single
        Dim bits As UInteger = Convert.ToUInt32(Trim(hex), 16)
        Return BitConverter.ToSingle(BitConverter.GetBytes(bits), 0)
    End Function

    Public Function Single2Hex(ByVal value As Single) As String
        Dim bits As UInteger = BitConverter.ToUInt32(BitConverter.GetBytes(value), 0)
        Return bits.ToString("X8")
    End Function

End Module
