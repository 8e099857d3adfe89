' Abstract base for a docked instrument. It declares the device command set that each concrete
' model must implement, holds the settings, status flags and per-sensor result tables that those
' commands and the rest of the program share, and provides helpers for reading dump files of the
' instrument's flash memory. The flash helpers work on a binary file opened with FreeFile and
' FileOpen. getAlarmSp and getAdderss classify an area by testing sector heads for erased 0xFF
' bytes and for the 0xEE 0xEE marker, and return a start address, an end sector and a rec_type.
' NextOne then walks sector by sector from that start, wrapping back to IntervalSectorSp when
' rec_type is 3. Every helper reads the sector layout fields directly, so those fields must be
' filled before any scan.
Imports System
Imports System.IO
Imports System.Windows.Forms
Imports System.Threading.Thread


''' <summary>
''' MustInherit because the MustOverride region declares the whole command set with no bodies. Only
''' a derived device class can be created, and it must supply every one of those members.
''' </summary>
Public MustInherit Class BaseDevice
    Inherits BaseCommunication

    '<<< Flash Memory >>>
    Friend threadFlashMemoryPartRead As System.Threading.Thread = Nothing

    ''' <summary>
    ''' Value of an erased flash byte. InitializeBinary fills new dump files with it. The scans
    ''' treat a sector whose head bytes are 0xFF as unwritten, but they test the literal &amp;HFF
    ''' rather than this constant.
    ''' </summary>
    Friend Const BLANK As Long = &HFF
    ''' <summary>
    ''' Two-byte 0xEE 0xEE pattern. getAlarmSp compares head bytes with 238, which is 0xEE, and
    ''' search_EEEE looks for two consecutive 0xEE bytes, so both match this value.
    ''' </summary>
    Protected Const START As Long = &HEEEE       ' #61166 /
    ''' <summary>
    ''' Interval area layout. Sp is the offset of the first sector and Sz is the sector stride. Ep
    ''' is the start of the last sector: getAdderss loops Sp To Ep Step Sz and gives Ep + Sz - 1 as
    ''' the area's last byte. getAdderss and both NextOne overloads read these fields directly, so
    ''' they must be set before a scan.
    ''' </summary>
    Friend IntervalSectorSp As Long
    Friend IntervalSectorEp As Long
    Friend IntervalSectorSz As Long
    ''' <summary>
    ''' The remaining areas repeat the same Sp, Ep and Sz Long triple. For the areas the shown
    ''' helpers use, Ep is the start of the last sector rather than the last byte, so keep that
    ''' convention when filling any of them.
    ''' </summary>
    Friend CalibrationSectorSp As Long
    Friend CalibrationSectorEp As Long
    Friend CalibrationSectorSz As Long
    Friend AlarmTrendSectorSp As Long
    Friend AlarmTrendSectorEp As Long
    Friend AlarmTrendSectorSz As Long
    Friend AlarmTrendSectorGap As Long
    ''' <summary>
    ''' Alarm-head layout read by getAlarmSp. The heads at Sp and Ep decide which of four cases
    ''' applies, and Sz is the step when walking forward to the first blank sector.
    ''' </summary>
    Friend AlarmHeadSectorSp As Long
    Friend AlarmHeadSectorEp As Long
    Friend AlarmHeadSectorSz As Long
    Friend EventAlarmSectorSp As Long
    Friend EventAlarmSectorEp As Long
    Friend EventAlarmSectorSz As Long
    Friend EventTroubleSectorSp As Long
    Friend EventTroubleSectorEp As Long
    Friend EventTroubleSectorSz As Long
    Friend AlarmWorkSectorSp As Long
    Friend AlarmWorkSectorEp As Long
    Friend AlarmWorkSectorESp As Long
    Friend AlarmWorkSectorSz As Long
    Friend PowerSectorSp As Long
    Friend PowerSectorEp As Long
    Friend PowerSectorSz As Long
    Friend SnapSectorSp As Long
    Friend SnapSectorEp As Long
    Friend SnapSectorSz As Long
    Friend SnapSectorSpExt As Long
    Friend SnapSectorEpExt As Long
    Friend SnapSectorSzExt As Long
    Friend SettingSectorSp As Long
    Friend SettingSectorEp As Long
    Friend SettingSectorSz As Long

    '
    'Log Sizes
    Friend LG_POWER_SZ As Integer
    Friend LG_CALIBRATION_SZ As Integer
    Friend LG_ALARM_EVENT_SZ As Integer
    Friend LG_TROUBLE_EVENT_SZ As Integer
    Friend LG_ALARM_TREND_SZ As Integer
    Friend LG_ALARM_HEAD_SZ As Integer
    Friend LG_ALARM_DATA_SZ As Integer
    Friend LG_ALARM_RECORD As Integer
    Friend LG_SNAP_REC_SZ As Integer
    Friend LG_SETTING_REC_SZ As Integer

    Friend FLASH_SIZE As Long
    Friend IRDA_GETN As Integer
#Region " D E C L A R A T I O N S "
    '   ### DECLARATIONS #############################################################################################################
    '
    Protected m_lastCalpage As Long
    '   Conn Status:
    '       0: standby (green)
    '       1: download (orange)
    '       2: calibrationstandby (green)
    '       3: calibration (orange)
    '       4; calibration (blue)
    ' 
    'Device Status:
    '   0: Standby(not calibration)
    '   1: Error
    '   2: Calibration running
    '   3: Calibration Fail
    '   4: pass

#End Region

#Region " E N U M N "


    ''' <summary>
    ''' Members are declared out of numeric order. A variable of this type holds the number, not
    ''' the position, so keep existing values when adding members. Every value from 0 to 60 is
    ''' already taken.
    ''' </summary>
    Public Enum EnumStatus
        Standby = 0             ' Standby (not calibration)
        Download = 1            ' Download is starting and
        BumpStandby = 2         ' Bump Standby
        Bump = 3                ' Bump is starting and
        BumpError = 4           ' Bump Error (LED red)
        ''' <summary>
        ''' Bump outcomes take 4, 8 and 10, while the calibration outcomes declared after them take
        ''' 7, 9 and 11, so the two families interleave numerically. Any test on a numeric range of
        ''' this enum would mix them.
        ''' </summary>
        BumpFail = 8            ' Bump Fail (LED red)
        BumpSuccess = 10        ' Bump Sucess (LED green)
        CalibrationStandby = 5  ' Calibration Standby
        Calibration = 6         ' Calibration is starting and
        CalibrationError = 7    ' Calibration Error (LED red)
        CalibrationFail = 9     ' Calibration Fail (LED red)
        CalibrationSuccess = 11 ' Calibration Sucess (LED green)
        ''' <summary>
        ''' From CommunicationError onward the values run consecutively from 12 to 60 in declaration
        ''' order. A member appended after PreCal with no explicit value therefore takes 61.
        ''' </summary>
        CommunicationError = 12
        ClearLogs = 13
        Discharge = 14          'Battery Discharge Actively Discharging
        Charge = 15             'Battery Charge
        BatteryFail = 16        'Fail
        GoOff = 17              ' Power Off
        Busy = 18               ' Busy 
        AlarmCheckStandby = 19  ' Alarm check Standby
        AlarmCheck = 20         ' Alarm check is starting
        AlarmCheckError = 21    ' Alarm check Error (LED red)
        AlarmCheckFail = 22     ' Alarm check Fail (LED red)
        AlarmCheckSuccess = 23  ' Alarm check Sucess (LED green)
        Reload = 24
        Load = 25
        None_status = 26
        Connection_Establishing = 27
        Connection_Recover = 28
        Connected_Standby = 29
        Connection_Error = 30
        Reset = 31
        Shut_Down = 32
        Download_Error = 33
        Upload = 34
        Upload_Error = 35
        Calibration_Completed_NG = 36
        Standby_COMMError = 37
        Completed = 38
        Zeroing = 39
        Get_Serial_No = 40
        Test_Download = 41
        Test_Upload = 42
        Bump_Completed = 43
        HardwareError = 44
        InitialThreshold = 45
        InitialDensityValue = 46
        ZeroCalibrationError = 47
        FullCalibrationError = 48
        ZeroCalibration = 49
        CubeChannelInitialized = 50
        DECON_BaseLine = 51
        DECON_Bump = 52
        DECON_ZeroCalibration = 53
        Pause = 54
        GasTest = 55
        CalibrationStart = 56
        BumpStart = 57
        CalibrationStable = 58
        CheckTurnOn = 59
        PreCal = 60
    End Enum

#End Region

#Region " M U S T O V E R R I D E "

    ''' <summary>
    ''' Derived devices must override every member of this region. Reads take no arguments or an
    ''' index, and writes take the new value or values. Nearly all return an Integer result code
    ''' whose meaning is set by each implementation.
    ''' </summary>
    Public MustOverride Function GasPointRead() As Integer
    Public MustOverride Function GasPointWrite(ByVal sensorValue() As Integer) As Integer
    Public MustOverride Function GasSensorTypeRead() As Integer
    Public MustOverride Function GasSensorTypeWrite(ByVal sensorValue() As Integer) As Integer
    Public MustOverride Function GasRatioRead() As Integer
    Public MustOverride Function GasRatioWrite(ByVal sensorValue() As Integer) As Integer
    Public MustOverride Function GasFullScaleRead() As Integer
    Public MustOverride Function GasFullScaleWrite(ByVal sensorValue() As Single) As Integer
    Public MustOverride Function GasDigitRead() As Integer
    Public MustOverride Function GasDigitWrite(ByVal sensorValue() As Single) As Integer
    Public MustOverride Function GasUnitRead() As Integer
    Public MustOverride Function GasUnitWrite(ByVal sensorValue() As Integer) As Integer
    Public MustOverride Function GasNameRead() As Integer
    Public MustOverride Function GasNameWrite(ByVal sensorValue() As String) As Integer
    Public MustOverride Function Station_UserRead() As Integer
    Public MustOverride Function Station_UserWrite(ByVal Station As Integer, ByVal User As Integer) As Integer
    Public MustOverride Function ZeroCalibrationRead() As Integer
    Public MustOverride Function ZeroCalibrationWrite() As Integer
    Public MustOverride Function ZeroCalibrationCheck() As Integer
    Public MustOverride Function GasCalibrationRead() As Integer
    ''' <summary>
    ''' Takes one Boolean per entry. GasCalibrationWrite2 further down takes one Single per entry
    ''' instead, and the two have separate check counterparts.
    ''' </summary>
    Public MustOverride Function GasCalibrationWrite(ByVal isExec() As Boolean) As Integer
    Public MustOverride Function GasCalibrationCheck() As Integer
    Public MustOverride Function SerialNumberRead() As Integer
    Public MustOverride Function SerialNumberWrite(ByVal sno As String) As Integer
    Public MustOverride Function ManufactureNumberRead() As Integer
    Public MustOverride Function ManufactureNumberWrite(ByVal sno As String) As Integer
    Public MustOverride Function StationIDRead() As Integer
    Public MustOverride Function StationIDWrite(ByVal lst() As String) As Integer
    Public MustOverride Function UserIDRead() As Integer
    Public MustOverride Function UserIDWrite(ByVal uid() As String) As Integer
    Public MustOverride Function GasCombinationRead() As Integer
    Public MustOverride Function GasCombinationWrite(ByVal lst() As Integer) As Integer
    Public MustOverride Function DateTimeRead() As Integer
    Public MustOverride Function DateTimeWrite(ByVal dateTimeData As DateTime) As Integer
    Public MustOverride Function FirstAlarmRead() As Integer
    Public MustOverride Function FirstAlarmWrite(ByVal sensorValue() As Single) As Integer
    Public MustOverride Function SecondAlarmRead() As Integer
    Public MustOverride Function SecondAlarmWrite(ByVal sensorValue() As Single) As Integer
    Public MustOverride Function STELAlarmRead() As Integer
    Public MustOverride Function STELAlarmWrite(ByVal sensorValue() As Single) As Integer
    Public MustOverride Function TWAAlarmRead() As Integer
    Public MustOverride Function TWAAlarmWrite(ByVal sensorValue() As Single) As Integer
    Public MustOverride Function AutoCALDensityRead() As Integer
    Public MustOverride Function AutoCALDensityWrite(ByVal sensorValue() As Single) As Integer
    Public MustOverride Function FlammablePatternRead() As Integer
    Public MustOverride Function FlammablePatternWrite(ByVal data1 As Integer, ByVal data2 As Integer) As Integer
    Public MustOverride Function AlarmPatternRead() As Integer
    Public MustOverride Function AlarmPatternWrite(ByVal isOn As Integer) As Integer
    Public MustOverride Function CalibrationIntervalRead() As Integer
    Public MustOverride Function CalibrationIntervalWrite(ByVal calibrationPeriod As Integer) As Integer
    Public MustOverride Function IntervalTrendCycleRead() As Integer
    Public MustOverride Function IntervalTrendCycleWrite(ByVal intervalTrendCycle As Integer) As Integer
    Public MustOverride Function IDVisibleOnOffRead() As Integer
    Public MustOverride Function IDVisibleOnOffWrite(ByVal isOn As Integer) As Integer
    Public MustOverride Function CalibrationReminderRead() As Integer
    Public MustOverride Function CalibrationReminderWrite(ByVal isOn As Integer) As Integer
    Public MustOverride Function CalibrationPeriodCheckMethodRead() As Integer
    Public MustOverride Function CalibrationPeriodCheckMethodWrite(ByVal checkMethod As Integer) As Integer
    Public MustOverride Function LaunchBreakOnOffRead() As Integer
    Public MustOverride Function LaunchBreakOnOffWrite(ByVal isOn As Integer) As Integer
    Public MustOverride Function AlarmSilenceOnOffRead() As Integer
    Public MustOverride Function AlarmSilenceOnOffWrite(ByVal isOn As Integer) As Integer
    Public MustOverride Function ConfirmationBeepRead() As Integer
    Public MustOverride Function ConfirmationBeepWrite(ByVal isOn As Integer) As Integer
    Public MustOverride Function DataLogOverwriteOnOffRead() As Integer
    Public MustOverride Function DataLogOverwriteOnOffWrite(ByVal isOn As Integer) As Integer
    Public MustOverride Function LCDBacklightTimeRead() As Integer
    Public MustOverride Function LCDBacklightTimeWrite(ByVal time As Integer) As Integer
    Public MustOverride Function NowDensityValueRead() As Integer
    Public MustOverride Function RomNumberRead() As Integer
    Public MustOverride Function SUMValueRead() As Integer
    Public MustOverride Function ADValueRead() As Integer
    Public MustOverride Function SubADValueRead() As Integer
    Public MustOverride Function EEPROMWrite() As Integer
    Public MustOverride Function DataLogClearExec() As Integer
    Public MustOverride Function DataLogClearRead() As Integer
    Public MustOverride Function DataLogClearWrite(ByVal isOn As Integer) As Integer
    Public MustOverride Function PowerOffWrite() As Integer
    Public MustOverride Function FlashMemoryDumpRead(ByVal filename As String) As Integer
    Public MustOverride Function FactorySaveSetWrite() As Integer
    Public MustOverride Function FactoryRestoreWrite() As Integer
    Public MustOverride Function LCDContrastRead() As Integer
    Public MustOverride Function LCDContrastWrite(ByVal contrast As Integer) As Integer
    Public MustOverride Function GasCalibrationWrite2(ByVal sensorValue() As Single) As Integer
    Public MustOverride Function GasCalibrationCheck2() As Integer
    Public MustOverride Function LastCalibrationRead() As Integer
    ''' <summary>
    ''' These Subs take the database connection as an argument rather than using a connection field,
    ''' since this class holds none.
    ''' </summary>
    Public MustOverride Sub InsertLastCalHist(ByVal logOleDB As General.OleDbCon)
    Public MustOverride Sub UpdatePortCal(ByVal logOleDB As General.OleDbCon)
    Public MustOverride Function LastBumpRead() As Integer
    Public MustOverride Sub UpdatePortBump(ByVal logOleDB As General.OleDbCon)
    Public MustOverride Function AllGasDataRead() As Integer
    Public MustOverride Function AllGasDataWrite(ByVal gas() As String, ByVal unit() As String, ByVal fullscale() As String, ByVal digit() As String) As Integer
    Public MustOverride Function ZeroSuppressRead() As Integer
    Public MustOverride Function ZeroSuppressWrite(ByVal sensorValue() As Integer) As Integer
    Public MustOverride Function ZeroFollowerRead() As Integer
    Public MustOverride Function ZeroFollowerWrite(ByVal sensorValue() As Integer) As Integer
    ''' <summary>
    ''' The only command check here that returns a Boolean rather than an Integer code; the command
    ''' string selects what is checked.
    ''' </summary>
    Public MustOverride Function CheckComplete(ByVal cmd As String) As Boolean
    Friend MustOverride Function RefreshDisplay(ByVal dat As String) As Integer
    Public MustOverride Function BalvePompRead() As Integer
    Public MustOverride Function BalvePompWrite(ByVal value As Integer) As Integer
    ''' <summary>
    ''' Second overload with an extra LoHi argument. Both forms must be overridden, and callers pick
    ''' one by argument count.
    ''' </summary>
    Public MustOverride Function BalvePompWrite(ByVal value As Integer, ByVal LoHi As Integer) As Integer
    Public MustOverride Function MEZeroSpanRead() As Integer
    Public MustOverride Function OxyAlarmTypeRead() As Integer
    Public MustOverride Function OxyAlarmTypeWrite(ByVal OxyAlarmType As Integer) As Integer
    Public MustOverride Function DestinationRead() As Integer
    Public MustOverride Function DestinationWrite(ByVal language As Integer) As Integer
    Public MustOverride Function AutoZeroRead() As Integer
    Public MustOverride Function AutoZeroWrite(ByVal AutoZero As Integer) As Integer
    Public MustOverride Function DemandZeroRead() As Integer
    Public MustOverride Function DemandZeroWrite(ByVal DemandZero As Integer) As Integer
    Public MustOverride Function MEDispAliveDispRead() As Integer
    Public MustOverride Function MEDispAliveDispWrite(ByVal MEDisp As Integer, ByVal AliveDisp As Integer) As Integer
    Public MustOverride Function CatMeEVRead() As Integer
    Public MustOverride Function CatMeEVWrite(ByVal CATData As Integer, ByVal MEData As Integer) As Integer
    Public MustOverride Function CatMeH2DARead() As Integer
    Public MustOverride Function CatMeH2DAWrite(ByVal CATData As Integer, ByVal MEData As Integer, ByVal H2Data As Integer) As Integer
    Public MustOverride Function CatMeZeroDARead() As Integer
    Public MustOverride Function LBModeRead() As Integer
    Public MustOverride Function LBModeWrite(ByVal LBMenu As Integer, ByVal BarTime As Integer, ByVal LeakBuzzer As Integer) As Integer
    Public MustOverride Function ConversionOnOffRead() As Integer
    Public MustOverride Function ConversionOnOffWrite(ByVal OnOff As Integer) As Integer
    Public MustOverride Function AlrRangeOnOffRead() As Integer
    Public MustOverride Function AlrRangeOnOffWrite(ByVal Oxy As Integer, ByVal H2s As Integer, ByVal Co As Integer) As Integer
    Public MustOverride Function ppmRangeRead() As Integer
    Public MustOverride Function ppmRangeWrite(ByVal isppm As Integer) As Integer
    Public MustOverride Function ShDryRead() As Integer
    Public MustOverride Function ShDryWrite(ByVal isDry As Integer) As Integer
    Public MustOverride Function PasswordOnOffRead() As Integer
    Public MustOverride Function PasswordOnOffWrite(ByVal OnOff As Integer) As Integer
    Public MustOverride Function PasswordRead() As Integer
    Public MustOverride Function PasswordWrite(ByVal data As String) As Integer
    Public MustOverride Function IRAutoRangeRead() As Integer
    Public MustOverride Function IRAutoRangeWrite(ByVal dat As Integer, ByVal Subdat() As Integer) As Integer
    Public MustOverride Function LongNameRead(ByVal typ As Integer) As Integer
    Public MustOverride Function LongNameWrite(ByVal typ As Integer, ByVal dat As String) As Integer
    Public MustOverride Function CATAlarmRead() As Integer
    Public MustOverride Function CATAlarmWrite(ByVal sensorValue() As Single) As Integer
    Public MustOverride Function LoggerPointerRead() As Integer
    Public MustOverride Function UserConvRead(ByVal No As Integer) As Integer
    Public MustOverride Function UserConvWrite(ByVal No As Integer, ByVal sname As String, ByVal lname As String, ByVal factor As Single) As Integer
    Public MustOverride Function PreDefConvRead(ByVal No As Integer) As Integer
    Public MustOverride Function PreDefConvWrite(ByVal No As Integer, ByVal sname As String, ByVal lname As String, ByVal factor As Single) As Integer
    Public MustOverride Function ConvInfoRead(ByVal No As Integer) As Integer
    Public MustOverride Function ConvInfoWrite(ByVal No As Integer, ByVal Warn As Single, ByVal Alarm As Single, ByVal Ratio As Single, ByVal [type] As Integer) As Integer
    Public MustOverride Function ConvCntRead() As Integer
    Public MustOverride Function ConvCntWrite(ByVal cnt As Integer) As Integer
    Public MustOverride Function PIDNameRead(ByVal No As Integer) As Integer
    Public MustOverride Function PIDNameWrite(ByVal No As Integer, ByVal sname As String, ByVal lname As String) As Integer
    Public MustOverride Function PIDHighRead(ByVal No As Integer) As Integer
    Public MustOverride Function PIDHighWrite(ByVal No As Integer, ByVal Digit As Single, ByVal Point As Integer, ByVal Unit As Integer, ByVal FullScale As Single, ByVal Warn As Single, ByVal Alarm As Single, ByVal Stel As Single, ByVal Twa As Single, ByVal AutoCal As Single, ByVal Factor As Single) As Integer
    Public MustOverride Function PIDLowRead(ByVal No As Integer) As Integer
    Public MustOverride Function PIDLowWrite(ByVal No As Integer, ByVal Digit As Single, ByVal Point As Integer, ByVal Unit As Integer, ByVal FullScale As Single, ByVal Warn As Single, ByVal Alarm As Single, ByVal Stel As Single, ByVal Twa As Single, ByVal AutoCal As Single, ByVal Factor As Single) As Integer
    Public MustOverride Function SubBoardWrite() As Integer
    Public MustOverride Function BatteryRead() As Integer
    Public MustOverride Function BatteryWrite(ByVal dat As Integer) As Integer
    Public MustOverride Function OtherEVRead() As Integer
    Public MustOverride Function OtherEVWrite(ByVal dat As Integer) As Integer
    Public MustOverride Function LogoDispRead() As Integer
    Public MustOverride Function LogoDispWrite(ByVal dat As Integer) As Integer
    Public MustOverride Function LogaRemainDispRead() As Integer
    Public MustOverride Function LogaRemainDispWrite(ByVal dat As Integer) As Integer
    Public MustOverride Function AlarmPointDispRead() As Integer
    Public MustOverride Function AlarmPointDispWrite(ByVal dat As Integer) As Integer
    Public MustOverride Function GasNameDispRead() As Integer
    Public MustOverride Function GasNameDispWrite(ByVal dat As Integer) As Integer
    Public MustOverride Function DateTimeDispRead() As Integer
    Public MustOverride Function DateTimeDispWrite(ByVal dat As Integer) As Integer
    Public MustOverride Function UserLogoRead() As Integer
    Public MustOverride Function UserLogoWrite(ByVal data As String) As Integer
    Public MustOverride Function DeviceConnectionConfirmRead() As Integer
    Public MustOverride Function BumpFuncRead() As Integer
    Public MustOverride Function AlarmCheckStart(ByVal dat As String) As Integer
    Public MustOverride Function AlarmCheckEnd() As Integer
    Friend MustOverride Sub InsertAlarmCheck(ByVal logOleDB As General.OleDbCon, ByVal cradle As String, ByVal calDatePc As DateTime, ByVal LEDResult As Integer, ByVal BuzzerResult As Integer, ByVal VibratorResult As Integer)
    Public MustOverride Function BumpIntervalRead() As Integer
    Public MustOverride Function BumpExec() As Integer
    Public MustOverride Function catOnOffRead() As Integer
    Public MustOverride Function catOnOffWrite(ByVal data1 As Integer) As Integer
    ''' <summary>
    ''' threadFlashRead and FlashMemoryPartRead share one parameter list: a file path, cradle text
    ''' and a PC-side time. The Friend Thread field at the top of the class is named after the
    ''' partial read.
    ''' </summary>
    Friend MustOverride Function threadFlashRead(ByVal FilePath As String, ByVal cradle As String, ByVal calDatePc As DateTime) As Integer
    Friend MustOverride Function FlashMemoryPartRead(ByVal FilePath As String, ByVal cradle As String, ByVal calDatePc As DateTime) As Integer
    ''' <summary>
    ''' Calibration, bump and alarm-check history writers all receive the cradle text and a PC-side
    ''' time together with the connection, so the caller decides which timestamp is recorded.
    ''' </summary>
    Friend MustOverride Sub InsertCalHist(ByVal logOleDB As General.OleDbCon, ByVal cradle As String, ByVal calDatePc As DateTime)
    Friend MustOverride Sub MakeCalErrHeader(ByVal dates As DateTime)
    Friend MustOverride Sub InsertBumpHist(ByVal logOleDB As General.OleDbCon, ByVal cradle As String, ByVal calDatePc As DateTime)
    Friend MustOverride Sub setBumpBuffer(ByVal gasNo As Short, ByVal after_result As Single, ByVal before_concentration As Single, ByVal judge As Single)
    Friend MustOverride Sub setHistBuffer(ByVal dates As DateTime)
    Friend MustOverride Sub setHeaderBuffer()
    Friend MustOverride Function DownloadLogs() As Integer
    Friend MustOverride Function getAllParameter() As Integer
    Friend MustOverride Function InsertDeviceLog(ByVal typ As Integer, ByVal newID As Long, ByVal logOleDB As General.OleDbCon, ByVal GetTime As DateTime) As Integer
    Friend MustOverride Sub Prepare_read()

#End Region

#Region " C U S T O M   P R O C E D U R E S "
'   ### CUSTOM PROCEDURES ########################################################################################################

    Public ReadOnly Property dates() As DateTime
        Get
            Try
                ' Returns slot 0 of mDates, the fixed date array with upper bound 512.
                dates = mDates(0)
            Catch ex As Exception
                dates = ""
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Sizes the three cylinder-gas arrays for indices 0 to idx, with 12 value columns (0 to 11)
    ''' per row. ReDim without Preserve discards earlier contents, so call it before filling and
    ''' refill afterwards. Example: idx 3 gives four map entries, four original entries and a 4 by
    ''' 12 value grid.
    ''' </summary>
    Public Sub CylinderGasMapRedim(ByVal idx As Integer)
        ReDim m_CylinderGasMapVal(idx, 11)
        ReDim m_CylinderGasMap(idx)
        ReDim m_CylinderGasMapOrg(idx)
    End Sub

    ''' <summary>
    ''' Default property, so a device d can be indexed directly as d(row, col). The getter returns
    ''' empty text when the arrays are not yet sized or an index is out of range. The setter has no
    ''' such guard and throws in those cases.
    ''' </summary>
    Default Public Property CylinderGasMapVal(ByVal idx As Integer, ByVal sIndx As Integer) As String
        Get
            Try
                CylinderGasMapVal = m_CylinderGasMapVal(idx, sIndx)
            Catch ex As Exception
                CylinderGasMapVal = ""
            End Try
        End Get
        Set(ByVal Value As String)
            m_CylinderGasMapVal(idx, sIndx) = Value
        End Set
    End Property

    ''' <summary>
    ''' Same guarded get and unguarded set as CylinderGasMapVal. CylinderGasMapOrg below is a
    ''' parallel array of equal length sized by the same CylinderGasMapRedim call.
    ''' </summary>
    Public Property CylinderGasMap(ByVal idx As Integer) As String
        Get
            Try
                CylinderGasMap = m_CylinderGasMap(idx)
            Catch ex As Exception
                CylinderGasMap = ""
            End Try
        End Get
        Set(ByVal Value As String)
            m_CylinderGasMap(idx) = Value
        End Set
    End Property
    Public Property CylinderGasMapOrg(ByVal idx As Integer) As String
        Get
            Try
                CylinderGasMapOrg = m_CylinderGasMapOrg(idx)
            Catch ex As Exception
                CylinderGasMapOrg = ""
            End Try
        End Get
        Set(ByVal Value As String)
            m_CylinderGasMapOrg(idx) = Value
        End Set
    End Property

    ''' <summary>
    ''' The twelve invalid flags and their m_invalid backing fields hold plain Boolean storage.
    ''' These accessors add no logic, and every flag starts False.
    ''' </summary>
    Public Property invalidLJ() As Boolean
        Get
            invalidLJ = m_invalidLJ
        End Get
        Set(ByVal Value As Boolean)
            m_invalidLJ = Value
        End Set
    End Property
    Public Property invalidG1() As Boolean
        Get
            invalidG1 = m_invalidG1
        End Get
        Set(ByVal Value As Boolean)
            m_invalidG1 = Value
        End Set
    End Property

    Public Property invalidLI() As Boolean
        Get
            invalidLI = m_invalidLI
        End Get
        Set(ByVal Value As Boolean)
            m_invalidLI = Value
        End Set
    End Property
    Public Property invalidLP() As Boolean
        Get
            invalidLP = m_invalidLP
        End Get
        Set(ByVal Value As Boolean)
            m_invalidLP = Value
        End Set
    End Property
    Public Property invalidGN() As Boolean
        Get
            invalidGN = m_invalidGN
        End Get
        Set(ByVal Value As Boolean)
            m_invalidGN = Value
        End Set
    End Property
    Public Property invalidFL() As Boolean
        Get
            invalidFL = m_invalidFL
        End Get
        Set(ByVal Value As Boolean)
            m_invalidFL = Value
        End Set
    End Property

    Public Property invalidLA() As Boolean
        Get
            invalidLA = m_invalidLA
        End Get
        Set(ByVal Value As Boolean)
            m_invalidLA = Value
        End Set
    End Property
    Public Property invalidLB() As Boolean
        Get
            invalidLB = m_invalidLB
        End Get
        Set(ByVal Value As Boolean)
            m_invalidLB = Value
        End Set
    End Property
    Public Property invalidLO() As Boolean
        Get
            invalidLO = m_invalidLO
        End Get
        Set(ByVal Value As Boolean)
            m_invalidLO = Value
        End Set
    End Property
    Public Property invalidFF() As Boolean
        Get
            invalidFF = m_invalidFF
        End Get
        Set(ByVal Value As Boolean)
            m_invalidFF = Value
        End Set
    End Property
    Public Property invalidWB() As Boolean
        Get
            invalidWB = m_invalidWB
        End Get
        Set(ByVal Value As Boolean)
            m_invalidWB = Value
        End Set
    End Property
    Public Property invalidHE() As Boolean
        Get
            invalidHE = m_invalidHE
        End Get
        Set(ByVal Value As Boolean)
            m_invalidHE = Value
        End Set
    End Property
    Public Property TrendSuffix() As String
        Get
            TrendSuffix = m_TrendSuffix
        End Get
        Set(ByVal Value As String)
            m_TrendSuffix = Value
        End Set
    End Property
    '
    Protected m_SensorCount As Short = 0
    ''' <summary>
    ''' The count fields are Protected, so derived classes set them while outside callers only read
    ''' them. All four start at 0.
    ''' </summary>
    Public ReadOnly Property SensorCount() As Short
        Get
            SensorCount = m_SensorCount
        End Get
    End Property
    Protected m_SensorCmdCount As Short = 0
    ''' <summary>
    ''' SensorCmdCount bounds the loops in elemCnt, elem1name, initSDMDataCal and initSDMDataBump.
    ''' At its default of 0 those loops do nothing, elemCnt returns 0 and elem1name returns the text
    ''' more.
    ''' </summary>
    Public ReadOnly Property SensorCmdCount() As Short
        Get
            SensorCmdCount = m_SensorCmdCount
        End Get
    End Property
    Protected m_SensorCmd7Count As Short = 0
    Public ReadOnly Property SensorCmd7Count() As Short
        Get
            SensorCmd7Count = m_SensorCmd7Count
        End Get
    End Property
    Protected m_SensorDataCount As Short = 0
    Public ReadOnly Property SensorDataCount() As Short
        Get
            SensorDataCount = m_SensorDataCount
        End Get
    End Property

    Protected m_Model As String                               'Model
    ''' <summary>
    ''' Serial number, station and user start as empty text, while m_Model starts as Nothing until
    ''' it is assigned.
    ''' </summary>
    Protected m_SerialNo As String = ""                                 'Serial No.
    Protected m_Station As String = ""                                 'Station
    Protected m_User As String = ""                                 'User
    Protected m_ID As Integer = -1                       'ID
    Protected m_SendNo As Integer = -1                       'SendNo
    Protected m_DockingModule As BaseCradle                 'Docking Module
    Protected m_IsSelected As Boolean = False                 'Selected device by checkbox control
    Protected m_did As Boolean = False                 'Selected for DB update

    Protected m_CylinderGasMapVal(,) As String
    Protected m_CylinderGasMap() As String
    Protected m_CylinderGasMapOrg() As String


    Public Property Model() As String
        Get
            Model = m_Model
        End Get
        Set(ByVal Value As String)
            m_Model = Value
        End Set
    End Property

    Public Property SerialNo() As String
        Get
            SerialNo = m_SerialNo
        End Get
        Set(ByVal Value As String)
            m_SerialNo = Value
        End Set
    End Property

    Public Property Station() As String
        Get
            Station = m_Station
        End Get
        Set(ByVal Value As String)
            m_Station = Value
        End Set
    End Property

    Public Property User() As String
        Get
            User = m_User
        End Get
        Set(ByVal Value As String)
            m_User = Value
        End Set
    End Property

    Public Property ID() As Integer
        Get
            ID = m_ID
        End Get
        Set(ByVal Value As Integer)
            m_ID = Value
        End Set
    End Property

    ''' <summary>
    ''' Cradle exposes m_DockingModule. debugCommanIn reads Cradle.PortName to build its file name,
    ''' so command logging writes nothing until a cradle is assigned.
    ''' </summary>
    Public Property Cradle() As BaseCradle
        Get
            Cradle = m_DockingModule
        End Get
        Set(ByVal Value As BaseCradle)
            m_DockingModule = Value
        End Set
    End Property
    '
    Protected m_AutoPowerOffTime As DateTime
    Protected m_IsAutoPowerOff As Boolean = False
    Protected m_Downloaded As Boolean = False                 'control download when time is changed
    Protected m_TrendSuffix As String                                       'Trend file name suffix
    Public Property AutoPowerOffTime() As DateTime
        Get
            AutoPowerOffTime = m_AutoPowerOffTime
        End Get
        Set(ByVal value As DateTime)
            m_AutoPowerOffTime = value
        End Set
    End Property

    Public Property IsAutoPowerOff() As Boolean
        Get
            IsAutoPowerOff = m_IsAutoPowerOff
        End Get
        Set(ByVal value As Boolean)
            m_IsAutoPowerOff = value
        End Set
    End Property
    Public Property Downloaded() As Boolean
        Get
            Downloaded = m_Downloaded
        End Get
        Set(ByVal value As Boolean)
            m_Downloaded = value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to 0, which is EnumStatus.Standby.
    ''' </summary>
    Protected m_Status As EnumStatus  'DeviceStatus from 'gs_deviceslist_struct.DeviceStatus as integer'
    Protected m_LastStatus As EnumStatus
    ''' <summary>
    ''' Status and LastStatus are independent. Setting one never updates the other, so code that
    ''' wants LastStatus to hold the previous state must copy it before changing Status.
    ''' </summary>
    Public Property Status() As EnumStatus
        Get
            Status = m_Status
        End Get
        Set(ByVal value As EnumStatus)
            m_Status = value
        End Set
    End Property
    Public Property LastStatus() As EnumStatus
        Get
            LastStatus = m_LastStatus
        End Get
        Set(ByVal value As EnumStatus)
            m_LastStatus = value
        End Set
    End Property

    Protected m_Sensor() As String
    Protected m_SensorBitNum As Integer                       'Sensor bit number (2=DUAL, 3=QUARTET, 5= HEXA)
    Protected m_AutoBumpProcDone As Boolean                 ' last cmd acceptio complete: true
    Protected m_AutoCalProcDone As Boolean                 ' last cmd acceptio complete: true
    ''' <summary>
    ''' Unlike the cylinder-gas accessors, Sensor has no Try. Reading or writing before m_Sensor is
    ''' sized, or past its end, throws.
    ''' </summary>
    Public Property Sensor(ByVal idx As Integer) As String
        Get
            Sensor = m_Sensor(idx)
        End Get
        Set(ByVal value As String)
            m_Sensor(idx) = value
        End Set
    End Property

    Public Property SensorBitNum() As Integer
        Get
            SensorBitNum = m_SensorBitNum
        End Get
        Set(ByVal value As Integer)
            m_SensorBitNum = value
        End Set
    End Property

    Public Property IsSelected() As Boolean
        Get
            IsSelected = m_IsSelected
        End Get
        Set(ByVal value As Boolean)
            m_IsSelected = value
        End Set
    End Property
    Public Property Did() As Boolean
        Get
            Did = m_did
        End Get
        Set(ByVal value As Boolean)
            m_did = value
        End Set
    End Property

    Protected m_IsFail As Boolean                             'device failed ( failure verification)
    Protected m_BumpIsFail As Boolean                         'device Bump Test failed (failure verification)
    Protected m_CalibrationIsFail As Boolean                  'device Calibration failed (failure verification)

    Public Property BumpIsFail() As Boolean
        Get
            BumpIsFail = m_BumpIsFail
        End Get
        Set(ByVal value As Boolean)
            m_BumpIsFail = value
        End Set
    End Property

    Public Property IsFail() As Boolean
        Get
            IsFail = m_IsFail
        End Get
        Set(ByVal value As Boolean)
            m_IsFail = value
        End Set
    End Property

    Public Property AutoBumpProcDone() As Boolean
        Get
            AutoBumpProcDone = m_AutoBumpProcDone
        End Get
        Set(ByVal value As Boolean)
            m_AutoBumpProcDone = value
        End Set
    End Property

    Public Property AutoCalProcDone() As Boolean
        Get
            AutoCalProcDone = m_AutoCalProcDone
        End Get
        Set(ByVal value As Boolean)
            m_AutoCalProcDone = value
        End Set
    End Property

    Public Property CalibrationIsFail() As Boolean
        Get
            CalibrationIsFail = m_CalibrationIsFail
        End Get
        Set(ByVal value As Boolean)
            m_CalibrationIsFail = value
        End Set
    End Property
    Protected m_BumpToCal As Boolean
    Public Property BumpToCal() As Boolean
        Get
            BumpToCal = m_BumpToCal
        End Get
        Set(ByVal value As Boolean)
            m_BumpToCal = value
        End Set
    End Property

    Protected m_FlowError As Integer
    Protected m_BaseFlow As Integer
    Protected m_BatteryErrorAlkali As Integer
    Protected m_BatteryErrorLi_ion As Integer
    Protected m_BatteryErrorNiMH As Integer
    Protected m_MaxFlow As Integer
    Protected m_err As Integer
    Protected m_ErrDescription As String
    Protected m_booleanTmp As Boolean
    Protected m_booleanTmp2 As Boolean
    Protected m_intTmp As Integer
    Protected m_intTmp2 As Integer
    Protected m_datetimeTmp As DateTime
    ''' <summary>
    ''' Exposes m_FlowError under the name FlowUpperLevel; no property carries the field's own name.
    ''' </summary>
    Public Property FlowUpperLevel() As Integer
        Get
            FlowUpperLevel = m_FlowError
        End Get
        Set(ByVal value As Integer)
            m_FlowError = value
        End Set
    End Property

    Public Property BaseFlow() As Integer
        Get
            BaseFlow = m_BaseFlow
        End Get
        Set(ByVal value As Integer)
            m_BaseFlow = value
        End Set
    End Property
    Public Property BatteryErrorAlkali() As Integer
        Get
            BatteryErrorAlkali = m_BatteryErrorAlkali
        End Get
        Set(ByVal value As Integer)
            m_BatteryErrorAlkali = value
        End Set
    End Property
    Public Property BatteryErrorNiMH() As Integer
        Get
            BatteryErrorNiMH = m_BatteryErrorNiMH
        End Get
        Set(ByVal value As Integer)
            m_BatteryErrorNiMH = value
        End Set
    End Property

    Public Property BatteryErrorLi_ion() As Integer
        Get
            BatteryErrorLi_ion = m_BatteryErrorLi_ion
        End Get
        Set(ByVal value As Integer)
            m_BatteryErrorLi_ion = value
        End Set
    End Property

    Public Property MaxFlow() As Integer
        Get
            MaxFlow = m_MaxFlow
        End Get
        Set(ByVal value As Integer)
            m_MaxFlow = value
        End Set
    End Property
    Public Property err() As Integer
        Get
            err = m_err
        End Get
        Set(ByVal value As Integer)
            m_err = value
            If value = -9 Then
                value = -9
            End If
        End Set
    End Property
    Public Property ErrDescription() As String
        Get
            ErrDescription = m_ErrDescription
        End Get
        Set(ByVal value As String)
            m_ErrDescription = value
        End Set
    End Property
    ''' <summary>
    ''' Scratch values open to any caller. The class gives them no fixed meaning, so look at every
    ''' reader and writer before reusing one for something new.
    ''' </summary>
    Public Property booleanTmp() As Boolean
        Get
            booleanTmp = m_booleanTmp
        End Get
        Set(ByVal value As Boolean)
            m_booleanTmp = value
        End Set
    End Property
    Public Property booleanTmp2() As Boolean
        Get
            booleanTmp2 = m_booleanTmp2
        End Get
        Set(ByVal value As Boolean)
            m_booleanTmp2 = value
        End Set
    End Property
    Public Property intTmp() As Integer
        Get
            intTmp = m_intTmp
        End Get
        Set(ByVal value As Integer)
            m_intTmp = value
        End Set
    End Property
    Public Property intTmp2() As Integer
        Get
            intTmp2 = m_intTmp2
        End Get
        Set(ByVal value As Integer)
            m_intTmp2 = value
        End Set
    End Property
    Protected mCount As Short = 0
    ''' <summary>
    ''' Fixed array of 513 dates with indices 0 to 512. The dates property exposes only slot 0.
    ''' </summary>
    Friend mDates(512) As DateTime

    Protected m_invalidHE As Boolean
    Protected m_invalidWB As Boolean
    Protected m_invalidFF As Boolean
    Protected m_invalidLO As Boolean
    Protected m_invalidLB As Boolean
    Protected m_invalidLA As Boolean
    Protected m_invalidFL As Boolean
    Protected m_invalidGN As Boolean
    Protected m_invalidLP As Boolean
    Protected m_invalidLI As Boolean
    Protected m_invalidG1 As Boolean
    Protected m_invalidLJ As Boolean

    ''' <summary>
    ''' Nine NAK flags, all False at start. They are Protected and have no accessors, so only
    ''' derived classes read or set them.
    ''' </summary>
    Protected NAK_AF As Boolean = False
    Protected NAK_UI As Boolean = False
    Protected NAK_UW As Boolean = False
    Protected NAK_BN As Boolean = False
    Protected NAK_UA As Boolean = False
    Protected NAK_LB As Boolean = False
    Protected NAK_LA As Boolean = False
    Protected NAK_G1 As Boolean = False
    Protected NAK_LJ As Boolean = False

    '*******************************************************************************
    Friend GasDataHist(6, 512) As GasHistoryValuesType

    ''' <summary>
    ''' Per-gas history record. In a fresh array its String members GasName, unit and IR_Hi_Unit
    ''' start as Nothing, the numeric fields start at 0 and Enabled starts False.
    ''' </summary>
    Friend Structure GasHistoryValuesType
        Dim SeqNo As Long
        Dim Before As Single
        Dim After As Single
        Dim GasName As String
        Dim BumpJudge As Integer
        Dim LunchBreak As Integer
        Dim FullScale As Single
        Dim Digit As Single
        Dim point As Integer
        Dim unit As String
        Dim Ratio As Single
        Dim Enabled As Boolean

        Dim Warn As Single
        Dim Alarm As Single
        Dim AlarmH As Single
        Dim Applied As Single
        Dim AppliedZero As Single
        Dim JudgeZero As Integer
        Dim BeforeZero As Single
        Dim AfterZero As Single

        Dim IR_Hi_Chg As Single
        Dim IR_Hi_Point As Integer
        Dim IR_Hi_FullScale As Single
        Dim IR_Hi_Unit As String
    End Structure

    ''' <summary>
    ''' Declared without a size. initSDMDataCal, initSDMDataBump and the SDMData accessors index
    ''' these arrays up to SensorCmdCount - 1, so they need at least SensorCmdCount elements first.
    ''' </summary>
    Protected m_SDMMailBump() As SDMMail
    Protected m_SDMMailCal() As SDMMail

    ''' <summary>
    ''' Backing array for the calibration certificate accessors. Like the mail arrays it has no size
    ''' until one is given, and every accessor indexes it directly.
    ''' </summary>
    Friend m_SDMCal() As SDMCalCertificate
    Public Structure SDMCalCertificate
        Dim Applied As Single
        Dim AppliedZero As Single
        Dim JudgeZero As Integer
        Dim BeforeZero As Single
        Dim AfterZero As Single
    End Structure


    Private m_ReadFlag As Boolean
    Public Property ReadFlag() As Boolean
        Get
            ReadFlag = m_ReadFlag
        End Get
        Set(ByVal value As Boolean)
            m_ReadFlag = value
        End Set
    End Property
    Public Property datetimeTmp() As DateTime
        Get
            datetimeTmp = m_datetimeTmp
        End Get
        Set(ByVal value As DateTime)
            m_datetimeTmp = value
        End Set
    End Property

    ''' <summary>
    ''' Decoded replies, one field per setting. Several settings share a response type: the four
    ''' alarm levels and AutoCAL density all use StructureCommandResponse2, and many on/off and
    ''' numeric settings use StructureCommandResponse4. The fields are Protected, so derived classes
    ''' can assign them, while the properties below expose them read-only.
    ''' </summary>
    Protected m_Point As StructureCommandResponse22
    Protected m_SensorType As StructureCommandResponse26
    Protected m_Ratio As StructureCommandResponse27
    Protected m_FullScale As StructureCommandResponse27
    Protected m_digit As StructureCommandResponse27
    Protected m_unit As StructureCommandResponse28
    Protected m_name As StructureCommandResponse28
    Protected m_station_user As StructureCommandResponse24
    Protected m_ZeroCalibration As StructureCommandResponse1
    Protected m_GasCalibration As StructureCommandResponse1
    Protected m_SerialNumber As StructureCommandResponse3
    Protected m_ManufactureNumber As StructureCommandResponse3
    Protected m_StationID As StructureCommandResponse23
    Protected m_UserID As StructureCommandResponse25
    Protected m_GasCombination As StructureCommandResponse7
    Protected m_DateTime As StructureCommandResponse6
    Protected m_FirstAlarm As StructureCommandResponse2
    Protected m_SecondAlarm As StructureCommandResponse2
    Protected m_STELAlarm As StructureCommandResponse2
    Protected m_TWAAlarm As StructureCommandResponse2
    Protected m_AutoCALDensity As StructureCommandResponse2
    Protected m_FlammableNew As Boolean
    Protected m_FlammablePattern As StructureCommandResponse29
    Protected m_AlarmPattern As StructureCommandResponse4
    Protected m_CalibrationInterval As StructureCommandResponse4
    Protected m_IntervalTrendCycle As StructureCommandResponse4
    Protected m_IDVisibleOnOff As StructureCommandResponse4
    Protected m_CalibrationReminder As StructureCommandResponse4
    Protected m_CalibrationPeriodCheckMethod As StructureCommandResponse4
    Protected m_LaunchBreakOnOff As StructureCommandResponse4
    Protected m_AlarmSilenceOnOff As StructureCommandResponse4
    Protected m_ConfirmationBeep As StructureCommandResponse4
    Protected m_DataLogOverwriteOnOff As StructureCommandResponse4
    Protected m_LCDBacklightTime As StructureCommandResponse4
    Protected m_NowDensityValue As StructureCommandResponse8
    Protected m_RomNumber As StructureCommandResponse9
    Protected m_SUMValue As StructureCommandResponse9
    Protected m_ADValue As StructureCommandResponse10
    Protected m_DataLogClear As StructureCommandResponse11
    Protected m_PowerOff As StructureCommandResponse11
    Protected m_FactorySaveSet As StructureCommandResponse11
    Protected m_FactoryRestore As StructureCommandResponse11
    Protected m_LCDContrast As StructureCommandResponse4
    Protected m_LastCalibration As StructureCommandResponse19
    Protected m_LastBump As StructureCommandResponse19
    Protected m_AllGasData As StructureCommandResponse15
    Protected m_ZeroSuppress As StructureCommandResponse31
    Protected m_ZeroFollower As StructureCommandResponse7
    Protected m_Complete As StructureCommandResponse18
    Protected m_BalvePomp As StructureCommandResponse4
    Protected m_MEZeroSpan As StructureCommandResponse31
    Protected m_OxyAlarmType As StructureCommandResponse4
    Protected m_Destination As StructureCommandResponse4
    Protected m_AutoZero As StructureCommandResponse4
    ''' <summary>
    ''' Unlike its neighbours, demand-zero state is a bare Integer rather than a response structure,
    ''' and DemandZero returns it as is.
    ''' </summary>
    Protected m_DemandZero As Integer
    Protected m_MEDispAliveDisp As StructureCommandResponse29
    protected m_CatMeEV As StructureCommandResponse29
    protected m_CatMeH2DA As StructureCommandResponse29
    protected m_CatMeZeroDA As StructureCommandResponse29
    protected m_LBMode As StructureCommandResponse29
    Protected m_ConversionOnOff As StructureCommandResponse4
    Protected m_AlrRangeOnOff As StructureCommandResponse29
    Protected m_ppmRange As StructureCommandResponse4
    Protected m_ShDry As StructureCommandResponse4
    Protected m_PasswordOnOff As StructureCommandResponse4
    Protected m_Password As StructureCommandResponse9
    Protected m_IRAutoRange As StructureCommandResponse32
    Protected m_LongName As StructureCommandResponse28
    Protected m_CATAlarm As StructureCommandResponse8
    Protected m_LoggerPointer As StructureCommandResponse33
    Protected m_UserConv As StructureCommandResponse34
    Protected m_PreDefConv As StructureCommandResponse34
    Protected m_ConvInfo As StructureCommandResponse35
    Protected m_ConvCnt As StructureCommandResponse4
    Protected m_PIDtable As StructureCommandResponse36
    Protected m_battery As StructureCommandResponse4
    Protected m_OtherEV As StructureCommandResponse4
    Protected m_LogoDisp As StructureCommandResponse4
    Protected m_LogaRemainDisp As StructureCommandResponse4
    Protected m_AlarmPointDisp As StructureCommandResponse4
    Protected m_GasNameDisp As StructureCommandResponse4
    Protected m_DateTimeDisp As StructureCommandResponse4
    Protected m_UserLogo As StructureCommandResponse9
    Protected m_PressureOffset As StructureCommandResponse12
    Protected m_BumpCond As StructureCommandResponse40
    Protected m_BumpFunc As StructureCommandResponse4
    Protected m_AlarmCheck As StructureCommandResponse29
    Protected m_AlarmCheckIsFail As Boolean
    Protected m_BumpInterval As StructureCommandResponse4
    Protected m_BumpResult As StructureCommandResponse41
    ''' <summary>
    ''' Each ReadOnly property here returns its m_ field unchanged. Outside code cannot replace a
    ''' stored reply through these properties; only derived classes assign the fields.
    ''' </summary>
    Public ReadOnly Property Point() As StructureCommandResponse22
        Get
            Point = m_Point
        End Get
    End Property

    Public ReadOnly Property SensorType() As StructureCommandResponse26
        Get
            SensorType = m_SensorType
        End Get
    End Property

    Public ReadOnly Property Ratio() As StructureCommandResponse27
        Get
            Ratio = m_Ratio
        End Get
    End Property

    Public ReadOnly Property FullScale() As StructureCommandResponse27
        Get
            FullScale = m_FullScale
        End Get
    End Property
    Public ReadOnly Property Digit() As StructureCommandResponse27
        Get
            Digit = m_digit
        End Get
    End Property
    Public ReadOnly Property Unit() As StructureCommandResponse28
        Get
            Unit = m_unit
        End Get
    End Property
    Public ReadOnly Property Name() As StructureCommandResponse28
        Get
            Name = m_name
        End Get
    End Property
    Public ReadOnly Property Station_User() As StructureCommandResponse24
        Get
            Station_User = m_station_user
        End Get
    End Property

    Public ReadOnly Property ZeroCalibration() As StructureCommandResponse1
        Get
            ZeroCalibration = m_ZeroCalibration
        End Get
    End Property

    Public ReadOnly Property GasCalibration() As StructureCommandResponse1
        Get
            GasCalibration = m_GasCalibration
        End Get
    End Property

    Public ReadOnly Property SerialNumber() As StructureCommandResponse3
        Get
            SerialNumber = m_SerialNumber
        End Get
    End Property

    Public ReadOnly Property ManufactureNumber() As StructureCommandResponse3
        Get
            ManufactureNumber = m_ManufactureNumber
        End Get
    End Property

    Public ReadOnly Property StationID() As StructureCommandResponse23
        Get
            StationID = m_StationID
        End Get
    End Property
    Public ReadOnly Property UserID() As StructureCommandResponse25
        Get
            UserID = m_UserID
        End Get
    End Property
    Public ReadOnly Property GasCombination() As StructureCommandResponse7
        Get
            GasCombination = m_GasCombination
        End Get
    End Property

    Public ReadOnly Property DateTime() As StructureCommandResponse6
        Get
            DateTime = m_DateTime
        End Get
    End Property

    Public ReadOnly Property FirstAlarm() As StructureCommandResponse2
        Get
            FirstAlarm = m_FirstAlarm
        End Get
    End Property
    Public ReadOnly Property SecondAlarm() As StructureCommandResponse2
        Get
            SecondAlarm = m_SecondAlarm
        End Get
    End Property
    Public ReadOnly Property STELAlarm() As StructureCommandResponse2
        Get
            STELAlarm = m_STELAlarm
        End Get
    End Property
    Public ReadOnly Property TWAAlarm() As StructureCommandResponse2
        Get
            TWAAlarm = m_TWAAlarm
        End Get
    End Property
    Public ReadOnly Property AutoCALDensity() As StructureCommandResponse2
        Get
            AutoCALDensity = m_AutoCALDensity
        End Get
    End Property
    Public ReadOnly Property FlammableNew() As Boolean
        Get
            FlammableNew = m_FlammableNew
        End Get
    End Property
    Public ReadOnly Property FlammablePattern() As StructureCommandResponse29
        Get
            FlammablePattern = m_FlammablePattern
        End Get
    End Property
    Public ReadOnly Property AlarmPattern() As StructureCommandResponse4
        Get
            AlarmPattern = m_AlarmPattern
        End Get
    End Property
    Public ReadOnly Property CalibrationInterval() As StructureCommandResponse4
        Get
            CalibrationInterval = m_CalibrationInterval
        End Get
    End Property
    Public ReadOnly Property IntervalTrendCycle() As StructureCommandResponse4
        Get
            IntervalTrendCycle = m_IntervalTrendCycle
        End Get
    End Property

    Public ReadOnly Property IDVisibleOnOff() As StructureCommandResponse4
        Get
            IDVisibleOnOff = m_IDVisibleOnOff
        End Get
    End Property

    Public ReadOnly Property CalibrationReminder() As StructureCommandResponse4
        Get
            CalibrationReminder = m_CalibrationReminder
        End Get
    End Property
    Public ReadOnly Property CalibrationPeriodCheckMethod() As StructureCommandResponse4
        Get
            CalibrationPeriodCheckMethod = m_CalibrationPeriodCheckMethod
        End Get
    End Property
    Public ReadOnly Property LaunchBreakOnOff() As StructureCommandResponse4
        Get
            LaunchBreakOnOff = m_LaunchBreakOnOff
        End Get
    End Property

    Public ReadOnly Property AlarmSilenceOnOff() As StructureCommandResponse4
        Get
            AlarmSilenceOnOff = m_AlarmSilenceOnOff
        End Get
    End Property

    Public ReadOnly Property ConfirmationBeep() As StructureCommandResponse4
        Get
            ConfirmationBeep = m_ConfirmationBeep
        End Get
    End Property

    Public ReadOnly Property DataLogOverwriteOnOff() As StructureCommandResponse4
        Get
            DataLogOverwriteOnOff = m_DataLogOverwriteOnOff
        End Get
    End Property

    Public ReadOnly Property LCDBacklightTime() As StructureCommandResponse4
        Get
            LCDBacklightTime = m_LCDBacklightTime
        End Get
    End Property

    Public ReadOnly Property NowDensityValue() As StructureCommandResponse8
        Get
            NowDensityValue = m_NowDensityValue
        End Get
    End Property

    Public ReadOnly Property RomNumber() As StructureCommandResponse9
        Get
            RomNumber = m_RomNumber
        End Get
    End Property

    Public ReadOnly Property SUMValue() As StructureCommandResponse9
        Get
            SUMValue = m_SUMValue
        End Get
    End Property

    Public ReadOnly Property ADValue() As StructureCommandResponse10
        Get
            ADValue = m_ADValue
        End Get
    End Property

    Public ReadOnly Property DataLogClear() As StructureCommandResponse11
        Get
            DataLogClear = m_DataLogClear
        End Get
    End Property
    Public ReadOnly Property PowerOff() As StructureCommandResponse11
        Get
            PowerOff = m_PowerOff
        End Get
    End Property
    Public ReadOnly Property FactorySaveSet() As StructureCommandResponse11
        Get
            FactorySaveSet = m_FactorySaveSet
        End Get
    End Property
    Public ReadOnly Property FactoryRestore() As StructureCommandResponse11
        Get
            FactoryRestore = m_FactoryRestore
        End Get
    End Property

    Public ReadOnly Property LCDContrast() As StructureCommandResponse4
        Get
            LCDContrast = m_LCDContrast
        End Get
    End Property
    Public ReadOnly Property LastCalibration() As StructureCommandResponse19
        Get
            LastCalibration = m_LastCalibration
        End Get
    End Property

    ''' <summary>
    ''' The only reply property with a public setter, so code outside the device can replace the
    ''' last-bump record directly.
    ''' </summary>
    Public Property LastBump() As StructureCommandResponse19
        Get
            LastBump = m_LastBump
        End Get
        Set(ByVal value As StructureCommandResponse19)
            m_LastBump = value
        End Set
    End Property

    Public ReadOnly Property AllGasData() As StructureCommandResponse15
        Get
            AllGasData = m_AllGasData
        End Get
    End Property

    Public ReadOnly Property ZeroSuppress() As StructureCommandResponse31
        Get
            ZeroSuppress = m_ZeroSuppress
        End Get
    End Property

    Public ReadOnly Property ZeroFollower() As StructureCommandResponse7
        Get
            ZeroFollower = m_ZeroFollower
        End Get
    End Property
    ''' <summary>
    ''' Check exposes m_Complete; the property and field names differ.
    ''' </summary>
    Public ReadOnly Property Check() As StructureCommandResponse18
        Get
            Check = m_Complete
        End Get
    End Property


    Public ReadOnly Property BalvePomp() As StructureCommandResponse4
        Get
            BalvePomp = m_BalvePomp
        End Get
    End Property


    Public ReadOnly Property MEZeroSpan() As StructureCommandResponse31
        Get
            MEZeroSpan = m_MEZeroSpan
        End Get
    End Property

    Public ReadOnly Property OxyAlarmType() As StructureCommandResponse4
        Get
            OxyAlarmType = m_OxyAlarmType
        End Get
    End Property

    Public ReadOnly Property Destination() As StructureCommandResponse4
        Get
            Destination = m_Destination
        End Get
    End Property

    Public ReadOnly Property AutoZero() As StructureCommandResponse4
        Get
            AutoZero = m_AutoZero
        End Get
    End Property

    Public ReadOnly Property DemandZero() As Integer
        Get
            DemandZero = m_DemandZero
        End Get
    End Property

    Public ReadOnly Property MEDispAliveDisp() As StructureCommandResponse29
        Get
            MEDispAliveDisp = m_MEDispAliveDisp
        End Get
    End Property


    Public ReadOnly Property CatMeEV() As StructureCommandResponse29
        Get
            CatMeEV = m_CatMeEV
        End Get
    End Property

    Public ReadOnly Property CatMeH2DA() As StructureCommandResponse29
        Get
            CatMeH2DA = m_CatMeH2DA
        End Get
    End Property
    Public ReadOnly Property CatMeZeroDA() As StructureCommandResponse29
        Get
            CatMeZeroDA = m_CatMeZeroDA
        End Get
    End Property

    Public ReadOnly Property LBMode() As StructureCommandResponse29
        Get
            LBMode = m_LBMode
        End Get
    End Property

    Public ReadOnly Property ConversionOnOff() As StructureCommandResponse4
        Get
            ConversionOnOff = m_ConversionOnOff
        End Get
    End Property

    Public ReadOnly Property AlrRangeOnOff() As StructureCommandResponse29
        Get
            AlrRangeOnOff = m_AlrRangeOnOff
        End Get
    End Property

    Public ReadOnly Property ppmRange() As StructureCommandResponse4
        Get
            ppmRange = m_ppmRange
        End Get
    End Property

    Public ReadOnly Property ShDry() As StructureCommandResponse4
        Get
            ShDry = m_ShDry
        End Get
    End Property
    Public ReadOnly Property PasswordOnOff() As StructureCommandResponse4
        Get
            PasswordOnOff = m_PasswordOnOff
        End Get
    End Property

    Public ReadOnly Property Password() As StructureCommandResponse9
        Get
            Password = m_Password
        End Get
    End Property


    Public ReadOnly Property IRAutoRange() As StructureCommandResponse32
        Get
            IRAutoRange = m_IRAutoRange
        End Get
    End Property

    Public ReadOnly Property LongName() As StructureCommandResponse28
        Get
            LongName = m_LongName
        End Get
    End Property


    Public ReadOnly Property CATAlarm() As StructureCommandResponse8
        Get
            CATAlarm = m_CATAlarm
        End Get
    End Property

    Public ReadOnly Property LoggerPointer() As StructureCommandResponse33
        Get
            LoggerPointer = m_LoggerPointer
        End Get
    End Property

    Public ReadOnly Property UserConv() As StructureCommandResponse34
        Get
            UserConv = m_UserConv
        End Get
    End Property

    Public ReadOnly Property PreDefConv() As StructureCommandResponse34
        Get
            PreDefConv = m_PreDefConv
        End Get
    End Property

    Public ReadOnly Property ConvInfo() As StructureCommandResponse35
        Get
            ConvInfo = m_ConvInfo
        End Get
    End Property

    Public ReadOnly Property ConvCnt() As StructureCommandResponse4
        Get
            ConvCnt = m_ConvCnt
        End Get
    End Property

    Public ReadOnly Property PIDtable() As StructureCommandResponse36
        Get
            PIDtable = m_PIDtable
        End Get
    End Property

    Public ReadOnly Property Battery() As StructureCommandResponse4
        Get
            Battery = m_battery
        End Get
    End Property
    Public ReadOnly Property OtherEV() As StructureCommandResponse4
        Get
            OtherEV = m_OtherEV
        End Get
    End Property
    Public ReadOnly Property LogoDisp() As StructureCommandResponse4
        Get
            LogoDisp = m_LogoDisp
        End Get
    End Property
    Public ReadOnly Property LogaRemainDisp() As StructureCommandResponse4
        Get
            LogaRemainDisp = m_LogaRemainDisp
        End Get
    End Property
    Public ReadOnly Property AlarmPointDisp() As StructureCommandResponse4
        Get
            AlarmPointDisp = m_AlarmPointDisp
        End Get
    End Property
    Public ReadOnly Property GasNameDisp() As StructureCommandResponse4
        Get
            GasNameDisp = m_GasNameDisp
        End Get
    End Property
    Public ReadOnly Property DateTimeDisp() As StructureCommandResponse4
        Get
            DateTimeDisp = m_DateTimeDisp
        End Get
    End Property
    Public ReadOnly Property UserLogo() As StructureCommandResponse9
        Get
            UserLogo = m_UserLogo
        End Get
    End Property
    Public ReadOnly Property PressureOffset() As StructureCommandResponse12
        Get
            PressureOffset = m_PressureOffset
        End Get
    End Property
    Public ReadOnly Property BumpCond() As StructureCommandResponse40
        Get
            BumpCond = m_BumpCond
        End Get
    End Property

    Public ReadOnly Property BumpFunc() As StructureCommandResponse4
        Get
            BumpFunc = m_BumpFunc
        End Get
    End Property

    Public ReadOnly Property AlarmCheck() As StructureCommandResponse29
        Get
            AlarmCheck = m_AlarmCheck
        End Get
    End Property

    Public Property AlarmCheckIsFail() As Boolean
        Get
            AlarmCheckIsFail = m_AlarmCheckIsFail
        End Get
        Set(ByVal Value As Boolean)
            m_AlarmCheckIsFail = Value
        End Set
    End Property

    Public ReadOnly Property BumpInterval() As StructureCommandResponse4
        Get
            BumpInterval = m_BumpInterval
        End Get
    End Property

    Public ReadOnly Property BumpResult() As StructureCommandResponse41
        Get
            BumpResult = m_BumpResult
        End Get
    End Property

    ''' <summary>
    ''' Held as a plain Integer, like m_DemandZero, rather than a response structure.
    ''' </summary>
    Protected m_catOnOff As Integer
    Public ReadOnly Property catOnOff() As Integer
        Get
            catOnOff = m_catOnOff
        End Get
    End Property

    ''' <summary>
    ''' Only derived classes can set the start time; StartTime exposes it read-only.
    ''' </summary>
    Protected m_startTime As DateTime
    Public ReadOnly Property StartTime() As DateTime
        Get
            StartTime = m_startTime
        End Get
    End Property

    Private m_waitSend As Boolean = False '
    ''' <summary>
    ''' Both wait flags have Private backing, so derived classes must go through these properties as
    ''' well. The two flags are independent and both start False.
    ''' </summary>
    Public Property WaitSendControl() As Boolean
        Get
            WaitSendControl = m_waitSend
        End Get
        Set(ByVal value As Boolean)
            m_waitSend = value
        End Set
    End Property

    Private m_waitSendStatus As Boolean = False ' 
    Public Property WaitSendStatus() As Boolean
        Get
            WaitSendStatus = m_waitSendStatus
        End Get
        Set(ByVal value As Boolean)
            m_waitSendStatus = value
        End Set
    End Property

    ''' <summary>
    ''' Splits a 12-character yyMMddHHmmss string into two-digit fields and puts 20 in front of the
    ''' year, so only years 2000 to 2099 can result. A string shorter than 12 characters, non-digit
    ''' text or an out-of-range field such as month 13 or hour 24 raises inside the Try and returns
    ''' the fixed 1900 fallback.
    ''' </summary>
    Public Function yyMMddHHmmss2DateTime(ByVal dateTimeStr As String) As Date
        Dim yy, MM, dd, HH, mi, ss As String
        Try
            yy = "20" & dateTimeStr.Substring(0, 2)
            MM = dateTimeStr.Substring(2, 2)
            dd = dateTimeStr.Substring(4, 2)
            HH = dateTimeStr.Substring(6, 2)
            mi = dateTimeStr.Substring(8, 2)
            ss = dateTimeStr.Substring(10, 2)
            ' The String parts are converted implicitly to Integer when passed to the Date
            ' constructor.
            Return New Date(yy, MM, dd, HH, mi, ss)
        Catch ex As Exception
            Return #1/1/1900#
        End Try
    End Function

    ''' <summary>
    ''' Reads six consecutive bytes from st: year offset, month, day, hour, minute and second. It
    ''' builds them into text and returns that through implicit String-to-DateTime conversion. A
    ''' conversion failure therefore raises inside the Try, as does an st + 5 past the array's end,
    ''' and both return the 1900 fallback.
    ''' </summary>
    Public Function logDate(ByVal vData() As Byte, ByVal st As Integer) As DateTime
        Dim dateYYYY, dateMM, dateDD, dateHH, dateMI, dateSS As String
        Try
            ' Only the year is padded. A byte of 7 becomes 07, and a byte of 123 is cut to its
            ' last two digits, 23. The other five fields go into the text unpadded.
            dateYYYY = "20" + Microsoft.VisualBasic.Right("0" & vData(st), 2)
            dateMM = vData(st + 1)
            dateDD = vData(st + 2)
            dateHH = vData(st + 3)
            dateMI = vData(st + 4)
            dateSS = vData(st + 5)
            ' Assembled in year/month/day hour:minute:second order and converted to DateTime only
            ' at the Return.
            Dim retDateStr = dateYYYY & "/" & dateMM & "/" & dateDD & " " & dateHH & ":" & dateMI & ":" & dateSS
            Return retDateStr
        Catch ex As Exception
            Return #1/1/1900#
        End Try
    End Function

    ''' <summary>
    ''' Turns ln bytes from st into text, one character per byte, and writes a space for each 0
    ''' byte, so the result always has ln characters. Example: hex bytes 41 00 42 give A, a space,
    ''' then B. An ln of 0 returns empty text, and st + ln past the array's end throws, because
    ''' nothing guards the index.
    ''' </summary>
    Public Function logStr(ByVal vData() As Byte, ByVal st As Integer, ByVal ln As Integer) As String
        Dim outStr As String = ""
        For i As Integer = st To st + ln - 1
            If vData(i) = 0 Then
                outStr = outStr + " "
            Else
                outStr = outStr + Chr(vData(i))
            End If
        Next
        Return outStr
    End Function

    ''' <summary>
    ''' Maps the byte pairs DD DD, FE FE and FF FF to -121, -118 and -101. Both bytes must match, so
    ''' a mixed pair such as FF 00 returns 0, as does any other pair. -101 is also the value
    ''' initSDMDataCal and initSDMDataBump put in fresh result slots.
    ''' </summary>
    Public Function isConcentration(ByVal v1 As Byte, ByVal v2 As Byte) As Integer
        Dim ret As Integer = 0
        If v1 = &HDD And v2 = &HDD Then
            ret = -121
        ElseIf v1 = &HFE And v2 = &HFE Then
            ret = -118
        ElseIf v1 = &HFF And v2 = &HFF Then
            ret = -101
        End If
        Return ret
    End Function
#End Region

#Region " F L A S H   M E M O R Y "
    '
    '############################################################################################################################       
    '                                  F L A S H   M E M O R Y  
    '############################################################################################################################       
    '
    Public Sub InitializeBinary(ByVal FilePath As String, ByVal FileSize As Integer)
        ' Creates or truncates FilePath with FileMode.Create and writes FileSize bytes of BLANK,
        ' giving an erased-flash image of that size. A FileSize of 0 writes an empty file.
        ' Failures are only written to g_AppLog as a stack trace, and the caller is not told.
        Dim bw As BinaryWriter
        Dim buf() As Byte
        Dim fs As FileStream

        Try
            fs = New FileStream(FilePath, FileMode.Create)
            bw = New BinaryWriter(fs, System.Text.Encoding.ASCII)
            ' VB array bounds are inclusive, so an upper bound of FileSize - 1 gives exactly
            ' FileSize bytes.
            ReDim buf(FileSize - 1)
            For i As Integer = 0 To FileSize - 1
                buf(i) = BLANK
            Next
            bw.Write(buf)
            ' Closing the BinaryWriter also closes the FileStream beneath it.
            bw.Close()
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Classifies the alarm-head area of a dump file by testing whether the first two bytes at
    ''' AlarmHeadSectorSp and at AlarmHeadSectorEp are 0xEE 0xEE. The start sector adds 1 to
    ''' blankCnt and the end sector adds 2, giving cases 0 to 3. Each case sets sp, eSec and
    ''' rec_type. Only case 1 rereads the file, walking forward from the start to the first sector
    ''' whose head is four 0xFF bytes.
    ''' </summary>
    Public Sub getAlarmSp(ByVal fpath As String, ByRef sp As Long, ByRef eSec As Long, ByRef rec_type As Integer)
        Dim bt() As Byte
        Dim adrsBt() As Byte
        Dim bSize As Integer = 4
        Dim blankCnt As Byte
        Dim fno As Integer = FreeFile()
        FileOpen(fno, fpath, OpenMode.Binary, OpenAccess.Read)

        ' getFlashDump treats these as zero-based offsets and returns 4 bytes, of which only the
        ' first two feed the marker test.
        adrsBt = getFlashDump(fno, AlarmHeadSectorSp, bSize)
        bt = getFlashDump(fno, AlarmHeadSectorEp, bSize)

        ' Both head reads happen before this close, so case 1 has to open the file again under a
        ' fresh number.
        FileClose(fno)
        blankCnt = 0
        ' Example: a start head of EE EE with an end head of 12 34 gives blankCnt 1, while EE EE
        ' at both heads gives 1 + 2 = 3.
        If adrsBt(0) = 238 And adrsBt(1) = 238 Then
            blankCnt = blankCnt + 1   'sp not available
        End If
        If bt(0) = 238 And bt(1) = 238 Then
            blankCnt = blankCnt + 2   'eSec not available
        End If

        Select Case blankCnt
            Case 0  'allocated entirely
                sp = AlarmHeadSectorSp
                eSec = AlarmHeadSectorSp
                rec_type = 0
            Case 1  'end of allocated memory
                sp = AlarmHeadSectorSp
                eSec = AlarmHeadSectorSp
                fno = FreeFile()
                FileOpen(fno, fpath, OpenMode.Binary, OpenAccess.Read)                  'open
                While True
                    ' The first step skips the start sector itself, so in this case eSec is always
                    ' past AlarmHeadSectorSp. Example: with Sp 0x10000 and Sz 0x1000, written
                    ' heads at 0x11000 and 0x12000 and FF FF FF FF at 0x13000 leave eSec at
                    ' 0x13000.
                    eSec = eSec + AlarmHeadSectorSz
                    bt = getFlashDump(fno, eSec, bSize)
                    If bt(0) = &HFF And bt(1) = &HFF And bt(2) = &HFF And bt(3) = &HFF Then
                        Exit While
                    End If
                End While
                FileClose(fno)
                rec_type = 1
            Case 2  'sp to end of file
                ' Case 2 begins one sector past AlarmHeadSectorSp and ends at AlarmHeadSectorEp.
                sp = AlarmHeadSectorSp + AlarmHeadSectorSz
                eSec = AlarmHeadSectorEp
                rec_type = 2
            Case 3  'empty
                sp = AlarmHeadSectorSp
                eSec = AlarmHeadSectorSp
                rec_type = 3
        End Select
    End Sub
    ''' <summary>
    ''' Finds where records start and end in the interval area. A downward pass from
    ''' IntervalSectorEp finds the highest written sector, adrsSt, and an upward pass from
    ''' IntervalSectorSp finds the lowest blank sector, adr. search_EEEE then looks for the 0xEE
    ''' 0xEE marker after the blank gap, falling back to the first sector, to set sp. rec_type comes
    ''' out as 0 (first sector blank, no marker after it), 1 (written up to a blank sector), 2
    ''' (first sector blank, marker later) or 3 (marker past a gap, so records wrap, which NextOne
    ''' follows). The Long layout fields are cast to Integer, so offsets must stay within Integer
    ''' range.
    ''' </summary>
    Public Sub getAdderss(ByVal fpath As String, ByRef sp As Integer, ByRef eSec As Integer, ByRef rec_type As Integer)
        Dim bt() As Byte
        Dim adr As Integer
        Dim adrsSt As Integer
        Dim bSize As Integer = 4
        Dim fno As Integer = FreeFile()
        FileOpen(fno, fpath, OpenMode.Binary, OpenAccess.Read)

        ' Downward pass. On a wholly blank area, with Ep - Sp a multiple of Sz, the loop runs out
        ' and leaves adr one step below IntervalSectorSp, which then becomes adrsSt.
        For adr = CType(IntervalSectorEp, Integer) To CType(IntervalSectorSp, Integer) Step CType(-1 * IntervalSectorSz, Integer)
            bt = getFlashDump(fno, adr, bSize)                    ' bSize = (Byte)Bit sizes of a read
            If Not (bt(0) = &HFF And bt(1) = &HFF And bt(2) = &HFF And bt(3) = &HFF) Then
                Exit For
            End If
        Next
        adrsSt = adr    'end of allocated memory. blank sector address

        ' Upward pass. It stops at the first sector whose head is four 0xFF bytes; if no sector is
        ' blank, the loop ends with adr past IntervalSectorEp.
        For adr = CType(IntervalSectorSp, Integer) To CType(IntervalSectorEp, Integer) Step CType(IntervalSectorSz, Integer)
            bt = getFlashDump(fno, adr, bSize)                    ' bSize = (Byte)Bit sizes of a read
            If bt(0) = &HFF And bt(1) = &HFF And bt(2) = &HFF And bt(3) = &HFF Then
                Exit For
            End If
        Next
        ' No blank sector: sp becomes -1, and eSec and rec_type keep whatever the caller passed
        ' in, because this path never assigns those ByRef arguments.
        If adr > IntervalSectorEp Then      ' when not find unallocated memory section 
            sp = -1
        ElseIf adr <> IntervalSectorEp Then '
            ' The search runs from the sector after the first blank one up to the last byte of the
            ' highest written sector. Example with Sp 0, Sz 0x1000, Ep 0x7000: sectors 0 to 2
            ' written and 3 to 7 blank give adrsSt 0x2000 and adr 0x3000. The range 0x4000 to
            ' 0x2FFF is empty, so search_EEEE returns -1 without reading, and the code falls
            ' through to the first-sector search.
            sp = search_EEEE(fno, adr + CType(IntervalSectorSz, Integer), adrsSt + CType(IntervalSectorSz, Integer) - 1)
            If sp = -1 Then     'not found EEEE blank
                If adr <> IntervalSectorSp Then
                    ' No marker after the gap, so look only inside the first sector, defaulting to
                    ' IntervalSectorSp when none is there.
                    sp = search_EEEE(fno, CType(IntervalSectorSp, Integer), CType(IntervalSectorSp + IntervalSectorSz - 1, Integer))
                    If sp = -1 Then
                        sp = CType(IntervalSectorSp, Integer)
                    End If
                    ' The last written sector before the gap. In the example above this gives
                    ' rec_type 1 and eSec 0x2000.
                    eSec = adr - CType(IntervalSectorSz, Integer)
                    rec_type = 1
                Else
                    sp = CType(IntervalSectorSp, Integer)
                    eSec = CType(IntervalSectorSp, Integer)
                    rec_type = 0
                End If
            Else
                ' Marker found after the gap. With the first sector blank, records run to the
                ' area's last byte (rec_type 2). Otherwise they wrap and end at the sector before
                ' the gap (rec_type 3). Example: sectors 0 and 1 written, 2 blank, and 3 to 7
                ' written with the marker inside them gives rec_type 3 and eSec 0x1000.
                If adr = IntervalSectorSp Then
                    rec_type = 2
                    eSec = CType(IntervalSectorEp + IntervalSectorSz - 1, Integer)
                Else
                    rec_type = 3
                    eSec = adr - CType(IntervalSectorSz, Integer)
                End If
            End If
        Else
            ' The only blank sector is the last one. Search everything from the area start to the
            ' end of the highest written sector, defaulting to IntervalSectorSp, and end at the
            ' sector before the blank one.
            sp = search_EEEE(fno, CType(IntervalSectorSp, Integer), adrsSt + CType(IntervalSectorSz, Integer) - 1)
            If sp = -1 Then     'not found EEEE blank
                sp = CType(IntervalSectorSp, Integer)
            End If
            eSec = adr - CType(IntervalSectorSz, Integer)
            rec_type = 1
        End If

        FileClose(fno)
    End Sub
    ''' <summary>
    ''' Works in FileGet's 1-based positions, hence the +1 on entry and the -2 on return: when a
    ''' match ends, adr is the position of the second 0xEE, and adr - 2 is the zero-based offset of
    ''' the first. A pair counts only if the byte four past the first 0xEE is 0x00 or 0x40. Example:
    ''' offsets 0x40 to 0x44 holding EE EE 12 34 00 return 0x40, while EE EE 12 34 05 is passed
    ''' over.
    ''' </summary>
    Public Function search_EEEE(ByVal fno As Integer, ByVal address As Integer, ByVal ed As Integer) As Integer
        Dim adr As Integer
        Dim bt As Byte
        Dim bEx(3) As Byte
        Dim stm As Integer
        'Find first 0xEEEE block number 
        '   address:    Area start address
        '   ed:         Area end   address
        '   Return:     =-1         not found
        '               Else        start address
        '
        adr = address + 1
        ' The bound ed + 1 makes ed an inclusive zero-based end offset.
        While adr <= ed + 1
            FileGet(fno, bt, adr)
            If bt = &HEE Then
                ' stm is 0 before any 0xEE, 1 after one, and 2 once a qualifying pair is found.
                ' Any byte other than 0xEE drops it back to 0.
                If stm = 0 Then
                    stm = 1
                Else
                    For j As Integer = 0 To 3
                        ' bEx(0) is the second 0xEE itself, so bEx(3) is the byte three positions
                        ' after it.
                        FileGet(fno, bEx(j), adr + j)
                    Next
                    If bEx(3) = 0 Then
                        stm = 2
                        Exit While
                    ElseIf bEx(3) = &H40 Then
                        stm = 2
                        Exit While
                    Else    ' different from 0xEEEE
                        ' A failed check resets stm to 0 even though the current byte is 0xEE. In
                        ' EE EE EE the third byte therefore starts a new pair instead of pairing
                        ' with the second.
                        stm = 0
                    End If
                End If
            Else
                stm = 0
            End If
            adr = adr + 1
        End While

        If stm = 2 Then
            Return adr - 2
        Else
            Return -1
        End If

    End Function

    'flash memory dump() 
    Public Function getFlashDump(ByVal fno As Integer, ByVal address As Long, ByVal bytes As Integer) As Byte()
        '   fno:        File No
        '   address:    Start address
        '   bytes:      Number of bytes required     
        '   Return:     One line dump data
        '
        Dim retB(bytes - 1) As Byte
        ' FileGet positions in Binary mode start at 1, so reading at address + stp for stp 1 to
        ' bytes fetches zero-based offsets address to address + bytes - 1. Example: address 0x100
        ' with 4 bytes reads positions 0x101 to 0x104. A bytes of 0 returns an empty array.
        Dim stp As Integer
        For stp = 1 To bytes
            FileGet(fno, retB(stp - 1), address + stp)            'dump
        Next
        Return retB
    End Function

    ''' <summary>
    ''' Steps adr forward one interval sector, rereads stp bytes there into bt and resets st to 0.
    ''' It returns False when the walk should stop. For rec_type other than 3, the step is taken
    ''' while adr &lt;= eSec, so a call made at eSec moves to eSec + Sz; past that it returns False
    ''' but still reads. With rec_type 3, reaching IntervalSectorEp wraps adr to IntervalSectorSp
    ''' and sets rec_type to -1, so later calls are bounded by eSec. stp is ByRef here but is never
    ''' changed.
    ''' </summary>
    Public Function NextOne(ByRef rec_type As Integer, ByVal fno As Integer, ByVal eSec As Long, ByRef adr As Long, ByRef st As Integer, ByRef stp As Integer, ByRef bt As Byte()) As Boolean
        Dim ret As Boolean = True

        If rec_type <> 3 Then               'not empty
            If adr <= eSec Then
                adr = adr + IntervalSectorSz
            Else
                ret = False
            End If
        Else
            ' Example with Sp 0, Sz 0x1000, Ep 0x7000: adr 0x6000 steps to 0x7000, and the next
            ' call, made at Ep, returns adr to 0 and sets rec_type to -1. An adr already above Ep
            ' stays where it is.
            If adr < IntervalSectorEp Then
                adr = adr + IntervalSectorSz
            ElseIf adr = IntervalSectorEp Then
                adr = IntervalSectorSp
                rec_type = -1
            End If
        End If
        st = 0
        bt = getFlashDump(fno, adr, stp)

        ' Only the first two bytes are tested, so stp must be at least 2 for this check to run.
        If (bt(0) = &HFF And bt(1) = &HFF) Then
            ret = False
            GoTo NextOneExit
        End If
NextOneExit:
        Return ret
    End Function

    ''' <summary>
    ''' Variant for scans that tolerate blank sectors. It stops only after four consecutive sectors
    ''' open with FF FF, counting them in the caller's ByRef blankCnt, which any written sector
    ''' resets to 0; the caller should therefore start it at 0. Other differences: the bounded walk
    ''' steps only while adr &lt; eSec, the wrap happens once adr is already past IntervalSectorEp,
    ''' and stp is ByVal, so a shortened read affects only this call.
    ''' </summary>
    Public Function NextOne(ByRef rec_type As Integer, ByVal fno As Integer, ByVal eSec As Long, ByRef adr As Long, ByRef st As Integer, ByVal stp As Integer, ByRef bt As Byte(), ByRef blankCnt As Integer) As Boolean
        Dim ret As Boolean = True

        If rec_type <> 3 Then   'not empty
            If adr < eSec Then
                adr = adr + IntervalSectorSz
            Else
                ret = False
            End If
        Else    'empty
            ' Here an adr equal to IntervalSectorEp still steps forward one sector. The wrap to
            ' IntervalSectorSp happens on the following call, when adr is above Ep.
            If adr <= IntervalSectorEp Then
                adr = adr + IntervalSectorSz
            ElseIf adr > IntervalSectorEp Then
                adr = IntervalSectorSp
                rec_type = -1
            End If                
            If adr > IntervalSectorEp Then
                ' When the step lands past IntervalSectorEp, the read length is cut by the
                ' overshoot, adr - IntervalSectorEp.
                stp = stp - (adr - IntervalSectorEp)
            End If
        End If
        st = 0
        bt = getFlashDump(fno, adr, stp)

        If (bt(0) = &HFF And bt(1) = &HFF) Then
            ' Example: heads FF FF, FF FF, 12 34 and FF FF leave blankCnt at 1. Three more blank
            ' heads then bring it to 4, and the call returns False.
            blankCnt = blankCnt + 1
            If blankCnt = 4 Then
                ret = False
                GoTo NextOneExit
            End If
        Else
            blankCnt = 0
        End If
NextOneExit:
        Return ret
    End Function
#End Region

#Region " D E V I C E   M A I L  P R O P E R T I E S "
    '
    '############################################################################################################################       
    '                        D E V I C E   M A I L  P R O P E R T I E S  
    '############################################################################################################################       
    '
    Public ReadOnly Property elemCnt() As Integer
        Get
            ' Counts sensors with a positive entry in GasCombination.Read.Sensor over indices 0 to
            ' SensorCmdCount - 1. Example: entries 0, 3, 0 and 2 give 2.
            Dim cnt As Integer = 0
            For i = 0 To SensorCmdCount - 1
                With GasCombination
                    If .Read.Sensor(i) > 0 Then cnt = cnt + 1
                End With
            Next
            Return cnt
        End Get
    End Property

    Public ReadOnly Property elem1name() As String
        Get
            ' Returns the trimmed Name.Read.Data entry when exactly one sensor is enabled, and the
            ' text more when the count is anything else, including 0. With several enabled sensors
            ' elem1name ends up holding the last one's name, but that value is not returned.
            ' Example: combination 0, 3, 0, 0 returns the name at index 1.
            Dim cnt As Integer = 0
            elem1name = ""
            For i = 0 To SensorCmdCount - 1
                With GasCombination
                    If .Read.Sensor(i) > 0 Then
                        With Name
                            elem1name = Trim(.Read.Data(i))
                        End With
                        cnt = cnt + 1
                    End If
                End With
            Next
            If cnt = 1 Then Return elem1name Else Return "more"
        End Get
    End Property
#End Region

#Region " C A L I B R A T I O N   C E R T I F I C A T E "

    Public Property Applied(ByVal index As Integer) As Single
        Get
            ' The certificate accessors index m_SDMCal directly, so it must be allocated with
            ' enough entries first; an unsized array or an index past its end throws. Setters
            ' write into the array element itself, because an array element of a structure type is
            ' a variable.
            Applied = m_SDMCal(index).Applied
        End Get
        Set(ByVal value As Single)
            m_SDMCal(index).Applied = value
        End Set
    End Property
    Public Property AppliedZero(ByVal index As Integer) As Single
        Get
            AppliedZero = m_SDMCal(index).AppliedZero
        End Get
        Set(ByVal value As Single)
            m_SDMCal(index).AppliedZero = value
        End Set
    End Property
    Public Property BeforeZero(ByVal index As Integer) As Single
        Get
            BeforeZero = m_SDMCal(index).BeforeZero
        End Get
        Set(ByVal value As Single)
            m_SDMCal(index).BeforeZero = value
        End Set
    End Property
    Public Property AfterZero(ByVal index As Integer) As Single
        Get
            AfterZero = m_SDMCal(index).AfterZero
        End Get
        Set(ByVal value As Single)
            m_SDMCal(index).AfterZero = value
        End Set
    End Property
    Public Property JudgeZero(ByVal index As Integer) As Integer
        Get
            JudgeZero = m_SDMCal(index).JudgeZero
        End Get
        Set(ByVal value As Integer)
            m_SDMCal(index).JudgeZero = value
        End Set
    End Property
#End Region

#Region " SDM M A I L "
    '
    '****************************************************************************************************************************************
    '   SDM - M A I L    *********************************************************************************************************************
    '****************************************************************************************************************************************
    '
    Public Property SDMDataCalZero(ByVal index As Integer) As Integer
        Get
            ' Exists because SDMDataCal returns the SDMMail structure by value. Setting
            ' PassFailZero on that returned copy would never reach m_SDMMailCal, so this property
            ' writes the element in place.
            SDMDataCalZero = m_SDMMailCal(index).PassFailZero
        End Get
        Set(ByVal value As Integer)
            m_SDMMailCal(index).PassFailZero = value
        End Set
    End Property
    ''' <summary>
    ''' Per-sensor result slot for mail reports. initSDMDataCal and initSDMDataBump reset Yes to
    ''' False, the four numbers to -101 and ResultTime to the 1900 fallback.
    ''' </summary>
    Public Structure SDMMail
        Dim Yes As Boolean
        Dim Before_TestGas As Single
        Dim After_TestResult As Single
        Dim PassFailZero As Integer
        Dim PassFail As Integer
        Dim ResultTime As DateTime
    End Structure
    Public ReadOnly Property SDMDataCal(ByVal index As Integer) As SDMMail
        Get
            SDMDataCal = m_SDMMailCal(index)

        End Get
    End Property
    ''' <summary>
    ''' Resets only slots 0 to SensorCmdCount - 1; entries beyond that keep their old values.
    ''' m_SDMMailCal must already hold at least SensorCmdCount elements, or the loop throws.
    ''' </summary>
    Public Sub initSDMDataCal()
        For i As Integer = 0 To SensorCmdCount - 1
            With m_SDMMailCal(i)
                .Yes = False
                .Before_TestGas = -101     '(N/A=-101)
                .After_TestResult = -101   '        
                .PassFailZero = -101       '        
                .PassFail = -101           '        
                .ResultTime = #1/1/1900#
            End With
        Next
    End Sub

    ''' <summary>
    ''' Same in-place write as SDMDataCalZero, for the bump array, since SDMDataBump also returns a
    ''' copy.
    ''' </summary>
    Public Property SDMDataBumpZero(ByVal index As Integer) As Integer
        Get
            SDMDataBumpZero = m_SDMMailBump(index).PassFailZero
        End Get
        Set(ByVal value As Integer)
            m_SDMMailBump(index).PassFailZero = value
        End Set
    End Property
    Public ReadOnly Property SDMDataBump(ByVal index As Integer) As SDMMail
        Get
            SDMDataBump = m_SDMMailBump(index)
        End Get
    End Property
    ''' <summary>
    ''' Mirror of initSDMDataCal for m_SDMMailBump, with the same sizing requirement and the same
    ''' reset values.
    ''' </summary>
    Public Sub initSDMDataBump()
        For i As Integer = 0 To SensorCmdCount - 1
            With m_SDMMailBump(i)
                .Yes = False
                .Before_TestGas = -101
                .After_TestResult = -101
                .PassFailZero = -101
                .PassFail = -101
                .ResultTime = #1/1/1900#
            End With
        Next
    End Sub
#End Region

#Region " D E B U G "
    ''' <summary>
    ''' Appends one timestamped line per command to a per-port, per-day file under
    ''' StartupDirectory\log, and does nothing in RELEASE log mode. Any exception inside the Try is
    ''' caught and ignored, including a missing log folder or an unset Cradle, so a logging failure
    ''' never reaches the caller.
    ''' </summary>
    Friend Sub debugCommanIn(ByVal cmdStr As String)
        Dim fStream As FileStream
        Dim fpath As String
        Dim srWriter As StreamWriter
        Try
            If g_AppLog.Mode = General.AppLog.EnumLogMode.RELEASE Then
                Exit Sub
            End If
            ' Format(Now, "s") gives the sortable yyyy-MM-ddTHH:mm:ss form. Its first 10
            ' characters with the dashes removed give a yyyyMMdd suffix, so a new file starts each
            ' day. Path.GetFileName keeps only the last path segment of the port name.
            fpath = StartupDirectory & "\log\SDM-PC3" & IO.Path.GetFileName(Cradle.PortName) & "Command" & Format(Now, "s").Substring(0, 10).Replace("-", "") & ".log"
            ' FileMode.Append creates the file if it is absent and positions writes at its end.
            fStream = New FileStream(fpath, FileMode.Append)
            srWriter = New StreamWriter(fStream, System.Text.Encoding.Default)
            ' The ff specifier gives hundredths of a second.
            srWriter.WriteLine(Format(Now, "HH:mm:ss.ff") + " | " + cmdStr)
            srWriter.Close()
            srWriter = Nothing
            fStream = Nothing
        Catch ex As Exception
        End Try
    End Sub
#End Region

End Class
