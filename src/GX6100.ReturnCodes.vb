Partial Public Class GX6100
    Inherits BaseDevice

#Region "Return codes and markers"
    ''' <summary>
    ''' Results of the command routines: 0 normal end, -9 when the reply could not be used
    ''' (the code the sibling NineK returns from the same routines).
    ''' </summary>
    Private Const DEFAULT_RTN As Integer = 0
    Private Const ERR_RTN_EQUIPMENT_PARAMETER_ERROR As Integer = -9
    ''' <summary>
    ''' Echo never matched within MaxRetry + 1 sends (-5), or an exception (-9).
    ''' </summary>
    Private Const RTN_XERR As Integer = -5
    Private Const RTN_ERR As Integer = -9

    ''' <summary>
    ''' Markers of an unregistered sensor slot: -100 for its sensor type, -101 (N/A) for its
    ''' full scale and digit.
    ''' </summary>
    Private Const DEFAULT_DATA As Integer = -100
    Private Const DEFAULT_DATA_FLOAT As Single = -101

    Private Const EndCodeEOT As String = ChrW(4)
    Private Const CH_EOT As String = ChrW(4)
    Private Const CH_ACK As String = ChrW(6)
    Private Const AckNAckACK As String = ChrW(6)
#End Region

    ''' <summary>
    ''' GasBase.LunchBreak value of a peak (PEAK) record; every other value is BASE.
    ''' </summary>
    Private Enum eLunchEnum As Integer
        GasPeak = 2
    End Enum

End Class
