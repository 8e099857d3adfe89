Partial Public Class EAGLE3
    Inherits BaseDevice

#Region "Return codes"
    Private Const ERR_CODE_Success As Integer = 0
    ''' <summary>
    ''' Results of the EAGLE3 command routines: 0 normal end, 1 when the echo never matched
    ''' within MaxRetry sends, 3 when an exception ended the routine.
    ''' </summary>
    Private Const FINISH As Integer = 0
    Private Const CODE_ERROR_MAXRETRY As Integer = 1
    Private Const CODE_ERROR_EXCEPTION As Integer = 3

    Private Const CHAR_EOT As String = ChrW(4)

    ''' <summary>
    ''' 0 on success; a write whose echo never matched gives -5, an exception -9.
    ''' </summary>
    Private Enum CommandResponseState As Integer
        NoError = 0
        NackOutOfRange = -5
        NackSystemError = -9
    End Enum
#End Region

#Region "Result codes"
    ''' <summary>
    ''' Zero-calibration status per sensor (SZ,C): 1 normal, 2 excessive drift, 0 failed.
    ''' </summary>
    Private Enum EnumZeroFail As Integer
        OK = 0
        OUTZEROSENSOR = -1
        NONE = 1
    End Enum

    ''' <summary>
    ''' Span-calibration status per sensor (S2,C), stored in GasCalibration.Write.SensorIsOK.
    ''' </summary>
    Private Class DoResult
        Public Enum DataResult As Integer
            OK = 0
            NG = 1
        End Enum
    End Class

    ''' <summary>
    ''' Pass/fail codes of the mailed results (SDMMail.PassFail): 0 passed, 1 failed.
    ''' </summary>
    Private Enum enumYorN As Integer
        Yes = 0
        No = 1
    End Enum

    Private Enum enumBumpJudge As Integer
        Passed = 0
        Fail = 1
    End Enum
#End Region

#Region "Indexes"
    ''' <summary>
    ''' Slot of mDates that holds the date of the bump test just run (entry 0, read by dates).
    ''' </summary>
    Private Enum DateIndex As Integer
        Bump_Now = 0
    End Enum

    ''' <summary>
    ''' Header kind passed to GetHeader/SetHeader for the calibration-history area.
    ''' </summary>
    Private Enum CHEADER As Integer
        HST = 2
    End Enum

    ''' <summary>
    ''' Log_Head TYPES value the trouble-event header is stored under (6, trouble events).
    ''' </summary>
    Private Enum DeviceModels As Integer
        Eagle2 = 6
    End Enum

    ''' <summary>
    ''' Channel of the HA (A/D value) reply that holds the base flow as a hex single.
    ''' </summary>
    Private Enum EnumEagleAdValue As Integer
        BaseFlow = 8
    End Enum
#End Region

End Class
