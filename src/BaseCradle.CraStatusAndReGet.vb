Imports DockingE2.General

Partial Public MustInherit Class BaseCradle
    Inherits BaseCommunication

    ''' <summary>
    ''' Kind of a calibration-area record in GasBase.Sampling: ManCalData (0) is a calibration,
    ''' any other value a bump test.
    ''' </summary>
    Public Enum CraStatus As Integer
        ManCalData = 0
    End Enum

    ''' <summary>
    ''' Asks the station to reload all of its data. A cradle without a station (GhostSDM) has
    ''' nothing to reload and returns 0; SDMBASE sends the command.
    ''' </summary>
    Friend Overridable Function ReGet() As Integer
        Return 0
    End Function

End Class
