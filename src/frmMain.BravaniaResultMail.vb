Option Strict Off
Option Explicit On

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Head of the calibration result mail (CalResult): model, serial numbers, station and user
    ''' ID, docking station, date and item, as in the other result mails.
    ''' </summary>
    Public Function BRAVANIAResultFormHead(ByVal dev As BaseDevice, ByVal calDatePc As Date, ByVal title As String) As String
        Return SDMResultFormHead(dev, calDatePc, title)
    End Function

    ''' <summary>
    ''' Body of the calibration result mail: the per-sensor table of SDMResultFormCal.
    ''' </summary>
    Public Function BRAVANIAResultFormCal(ByVal dev As BaseDevice) As String
        Return SDMResultFormCal(dev)
    End Function

End Class
