Option Explicit On

''' <summary>
''' Names of the station's states that the calibration and bump loops compare with the values
''' read from it.
''' </summary>
Public Class SDM

    Public Class Station

        ''' <summary>A yes/no state of the station as it reports it (e.g. the pump valve, BalvePomp).</summary>
        Public Enum EnumStatusYesNo
            No = 0
            Yes = 1
        End Enum

    End Class

End Class
