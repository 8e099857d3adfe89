' Holds the EAGLE3 device's response layouts, gas-table row types and the settings overrides that
' this device answers with no command. It also has a lookup and CSV helpers that work on
' class-wide state: the two-dimensional LIData table, AllGasData, the StationID and UserID lists
' and LP_IsobutaneNO. GetTableNo matches a gas's current name, full scale and unit against one
' LIData row to find its column. The CSV functions write those tables as text, one record per
' CrLf-terminated line with a 1-based index first. The two Csv2 subs read such text back into the
' station and user lists, filling slots in line order.
Option Explicit On

Partial Public Class EAGLE3
    Inherits BaseDevice

    Structure WBStructure
        Dim Mode As Integer
    End Structure

    ''' <summary>
    ''' Wraps the fields of one reply under a single member R, the pattern the other Response
    ''' structures share.
    ''' </summary>
    Structure ResponsePSV
        Structure PSV
            Dim PNO As String
            Dim SUM As String
            Dim VER As String
        End Structure
        Dim R As PSV
    End Structure

    Structure ResponseSA
        Dim R As Range_DispData
    End Structure

    ''' <summary>
    ''' The VBFixedArray attributes here and below set the element count only for VB file I/O and
    ''' marshaling. The array field stays Nothing until it is allocated, for example with ReDim or
    ''' Initialize.
    ''' </summary>
    Structure ResponseSBO_E3
        Structure ResChRange
            Dim Dates As Date
            Dim Before As Range_DispData
            Dim After As Range_DispData
        End Structure
        Structure ResCh
            Dim Lo As ResChRange
            Dim Hi As ResChRange
        End Structure
        Structure Res
            ''' <summary>
            ''' Bound 127 means 128 channel entries, indices 0 to 127, each with a Lo and a Hi
            ''' record.
            ''' </summary>
            <VBFixedArray(127)> Dim Ch() As ResCh
            Dim CATunit As Byte
        End Structure
        Dim R As Res
    End Structure

    Structure ResponseDN
        Structure Resdata
            ''' <summary>
            ''' Bound 11 gives 12 entries, indices 0 to 11, the same count as ResponseL9's List.
            ''' </summary>
            <VBFixedArray(11)> Dim Ch() As Range_DispData
            Dim CP As String
        End Structure
        Dim R As Resdata
    End Structure

    Structure ResponseLY
        Structure Resdata
            Dim Lower As ByteCh
            Dim Upper As ByteCh
        End Structure
        Dim R As Resdata
    End Structure

    Structure ResponseS4
        Structure Resdata
            Dim LimitLower As Range_DispData
            Dim LimitUpper As Range_DispData
        End Structure
        Dim R As Resdata
    End Structure

    Structure ResponseB9
        Structure Resdata
            Dim Lower As Range_DispData
            Dim Upper As Range_DispData
        End Structure
        Dim R As Resdata
    End Structure

    Structure ResponseA7
        Structure Resdata
            Dim Warning As Range_DispData
            Dim Alarm As Range_DispData
            Dim AlarmH As Range_DispData
            Dim Stel As Range_DispData
            Dim Twa As Range_DispData
        End Structure
        Dim R As Resdata
    End Structure

    Structure ResponseL9
        Structure Resp
            Dim GasName3 As String
            Dim GasName As String
            Dim FullScale As UInt16
            Dim UnitCode As Byte
            Dim Digit As Byte
            Dim Point As Byte
            Dim Warning As UInt16
            Dim Alarm As UInt16
            Dim AlarmH As UInt16
            ''' <summary>
            ''' ratioISO, ratioIEC and ratioSTN are stored as raw unsigned integers, exactly as
            ''' received, with no scaling applied here.
            ''' </summary>
            Dim ratioISO As UInt32
            Dim ratioIEC As UInt32
            Dim ratioSTN As UInt32
            Dim BaseGasFlag As Byte
        End Structure
        Structure Resp0
            ''' <summary>
            ''' Twelve gas descriptions, indices 0 to 11.
            ''' </summary>
            <VBFixedArray(11)> Dim List() As Resp
        End Structure
        Dim R As Resp0
    End Structure

    '-LI

    Friend Structure LIType
        ''' <summary>
        ''' One gas entry of an LIData row. GasTable2Csv writes these fields in exactly this
        ''' declaration order, after the column index.
        ''' </summary>
        Dim Name3 As String
        Dim Name As String
        ''' <summary>
        ''' FullScale and Unit, together with Name, are the three fields GetTableNo compares to pick
        ''' a table column.
        ''' </summary>
        Dim FullScale As Single
        Dim Digit As Single
        Dim Point As Integer
        Dim Unit As String
        Dim Warn As Single
        Dim Alarm As Single
        Dim AlarmH As Single
        Dim Stel As Single
        Dim Twa As Single
        Dim AutoCal As Single
        Dim AlarmLoLimit As Single
        Dim AlarmHiLimit As Single
        Dim StelLoLimit As Single
        Dim StelHiLimit As Single
        Dim TWALoLimit As Single
        Dim TWAHiLimit As Single
        Dim CalLoLimit As Single
        Dim CalHiLimit As Single
    End Structure

    ''' <summary>
    ''' Finds the column of row GasIndex in LIData whose Name, FullScale and Unit all equal
    ''' AllGasData's current values for that gas. The first full match wins. When nothing matches,
    ''' the result is 0, which is the same value a match in column 0 gives. GasIndex must be a valid
    ''' first index of LIData and of AllGasData's lists. Example: if columns 2 and 5 both match, 2
    ''' is returned.
    ''' </summary>
    ReadOnly Property GetTableNo(ByVal GasIndex As Integer) As Integer
        Get
            Dim flgEnd As Boolean = False
            Dim ret As Integer = 0
            ' The scan covers every column of the row, up to and including UBound.
            For k = 0 To UBound(LIData, 2)
                If AllGasData.Read.GasName(GasIndex) = LIData(GasIndex, k).Name Then
                    ' FullScale is a Single, so equality here is exact: a value that differs only
                    ' by rounding does not match.
                    If AllGasData.Read.FullScale(GasIndex) = LIData(GasIndex, k).FullScale Then
                        If AllGasData.Read.Unit(GasIndex) = LIData(GasIndex, k).Unit Then
                            ret = k
                            flgEnd = True
                            Exit For
                        End If
                    End If
                End If
            Next
            Return ret
        End Get
    End Property

    ''' <summary>
    ''' The overrides below with empty bodies return Integer's default of 0. For this device, each
    ''' of those reads and writes finishes at once with that value and touches no state.
    ''' </summary>
    Public Overrides Function LCDContrastRead() As Integer
    End Function


    Public Overrides Function LCDContrastWrite(ByVal contrast As Integer) As Integer
    End Function

    Public Overrides Function AlarmPointDispRead() As Integer
    End Function

    Public Overrides Function AlarmPointDispWrite(ByVal dat As Integer) As Integer
    End Function

    Public Overrides Function FlammablePatternRead() As Integer
    End Function

    Public Overrides Function FlammablePatternWrite(ByVal data1 As Integer, ByVal data2 As Integer) As Integer
    End Function


    ''' <summary>
    ''' Same result as the empty overrides, with the 0 written out.
    ''' </summary>
    Public Overrides Function GasCalibrationCheck2() As Integer
        Return 0
    End Function

    Public Overrides Function ConfirmationBeepRead() As Integer
    End Function

    Public Overrides Function ConfirmationBeepWrite(ByVal typ As Integer) As Integer
    End Function


    Public Overrides Function LBModeRead() As Integer
    End Function

    Public Overrides Function LBModeWrite(ByVal LBMenu As Integer, ByVal BarTime As Integer, ByVal LeakBuzzer As Integer) As Integer
    End Function

    Public Overrides Function AlarmSilenceOnOffRead() As Integer
    End Function


    Public Overrides Function AlarmSilenceOnOffWrite(ByVal isOn As Integer) As Integer
    End Function

    Public Overrides Function PIDNameRead(ByVal No As Integer) As Integer

    End Function

    Public Overrides Function PIDNameWrite(ByVal No As Integer, ByVal lname As String, ByVal sname As String) As Integer

    End Function

    Public Overrides Function AlrRangeOnOffRead() As Integer

    End Function

    Public Overrides Function AlrRangeOnOffWrite(ByVal Oxy As Integer, ByVal H2s As Integer, ByVal Co As Integer) As Integer

    End Function
    Public Overrides Function ppmRangeRead() As Integer

    End Function
    Public Overrides Function ppmRangeWrite(ByVal isppm As Integer) As Integer

    End Function
    Public Overrides Function DataLogClearRead() As Integer

    End Function
    Public Overrides Function DataLogClearWrite(ByVal isOn As Integer) As Integer

    End Function

    Public Overrides Function ShDryRead() As Integer


    End Function

    Public Overrides Function ShDryWrite(ByVal isDry As Integer) As Integer

    End Function

    Public Overrides Function BatteryWrite(ByVal dat As Integer) As Integer

    End Function

    Public Overrides Function CATAlarmRead() As Integer
    End Function

    Public Overrides Function CATAlarmWrite(ByVal sensorValue() As Single) As Integer

    End Function


    Public Overrides Function SubADValueRead() As Integer
    End Function

    Public Overrides Function Station_UserRead() As Integer
    End Function

    Public Overrides Function Station_UserWrite(ByVal Station As Integer, ByVal User As Integer) As Integer

    End Function

    Public Overrides Function GasCombinationRead() As Integer

    End Function

    Public Overrides Function GasCombinationWrite(ByVal lst() As Integer) As Integer

    End Function

    Public Overrides Function GasFullScaleRead() As Integer

    End Function

    Public Overrides Function GasFullScaleWrite(ByVal sensorValue() As Single) As Integer

    End Function

    Public Overrides Function GasDigitRead() As Integer

    End Function

    Public Overrides Function GasDigitWrite(ByVal sensorValue() As Single) As Integer

    End Function


    Public Overrides Function GasUnitRead() As Integer

    End Function

    Public Overrides Function GasUnitWrite(ByVal sensorValue() As Integer) As Integer

    End Function

    Public Overrides Function ConversionOnOffRead() As Integer

    End Function

    Public Overrides Function ConversionOnOffWrite(ByVal isOn As Integer) As Integer

    End Function

    Public Overrides Function PasswordOnOffRead() As Integer

    End Function

    Public Overrides Function PasswordOnOffWrite(ByVal isOn As Integer) As Integer

    End Function

    Public Overrides Function PasswordRead() As Integer

    End Function

    Public Overrides Function PasswordWrite(ByVal dat As String) As Integer

    End Function
    Public Overrides Function IRAutoRangeRead() As Integer

    End Function
    Public Overrides Function IRAutoRangeWrite(ByVal dat As Integer, ByVal Subdat() As Integer) As Integer

    End Function
    Public Overrides Function LongNameRead(ByVal typ As Integer) As Integer
    End Function
    Public Overrides Function LongNameWrite(ByVal typ As Integer, ByVal dat As String) As Integer

    End Function

    Public Overrides Function UserConvRead(ByVal No As Integer) As Integer

    End Function

    Public Overrides Function UserConvWrite(ByVal No As Integer, ByVal lname As String, ByVal sname As String, ByVal factor As Single) As Integer

    End Function

    Public Overrides Function GasRatioRead() As Integer
    End Function

    Public Overrides Function GasRatioWrite(ByVal sensorValue() As Integer) As Integer

    End Function

    Public Overrides Function ConvCntRead() As Integer

    End Function
    Public Overrides Function ConvCntWrite(ByVal cnt As Integer) As Integer

    End Function
    Public Overrides Function PreDefConvRead(ByVal No As Integer) As Integer

    End Function

    Public Overrides Function PreDefConvWrite(ByVal No As Integer, ByVal lname As String, ByVal sname As String, ByVal factor As Single) As Integer

    End Function

    Public Overrides Function GasNameRead() As Integer

    End Function

    Public Overrides Function GasNameWrite(ByVal sensorValue() As String) As Integer

    End Function

    Public Overrides Function GasSensorTypeRead() As Integer

    End Function

    Public Overrides Function GasSensorTypeWrite(ByVal sensorValue() As Integer) As Integer

    End Function
    Public Overrides Function GasPointRead() As Integer

    End Function

    Public Overrides Function GasPointWrite(ByVal sensorValue() As Integer) As Integer

    End Function
    Public Overrides Function BatteryRead() As Integer
    End Function

    Public Overrides Function CatMeEVRead() As Integer

    End Function

    Public Overrides Function CatMeEVWrite(ByVal CATData As Integer, ByVal MEData As Integer) As Integer
    End Function

    Public Overrides Function CatMeH2DARead() As Integer

    End Function
    Public Overrides Function CatMeH2DAWrite(ByVal CATData As Integer, ByVal MEData As Integer, ByVal H2Data As Integer) As Integer

    End Function

    Public Overrides Function CatMeZeroDARead() As Integer

    End Function
    Public Overrides Function MEZeroSpanRead() As Integer

    End Function

    Public Overrides Function FactorySaveSetWrite() As Integer
    End Function

    Public Overrides Function FactoryRestoreWrite() As Integer

    End Function

    Public Overrides Function PIDLowRead(ByVal No As Integer) As Integer

    End Function

    Public Overrides Function PIDLowWrite(ByVal No As Integer, ByVal Digit As Single, ByVal Point As Integer, ByVal Unit As Integer, ByVal FullScale As Single, ByVal Warn As Single, ByVal Alarm As Single, ByVal Stel As Single, ByVal Twa As Single, ByVal AutoCal As Single, ByVal Factor As Single) As Integer

    End Function

    Public Overrides Function PIDHighRead(ByVal No As Integer) As Integer

    End Function

    Public Overrides Function PIDHighWrite(ByVal No As Integer, ByVal Digit As Single, ByVal Point As Integer, ByVal Unit As Integer, ByVal FullScale As Single, ByVal Warn As Single, ByVal Alarm As Single, ByVal Stel As Single, ByVal Twa As Single, ByVal AutoCal As Single, ByVal Factor As Single) As Integer

    End Function

    Public Overrides Function MEDispAliveDispRead() As Integer

    End Function
    Public Overrides Function MEDispAliveDispWrite(ByVal MEDisp As Integer, ByVal AliveDisp As Integer) As Integer

    End Function
    Public Overrides Function LogaRemainDispRead() As Integer
    End Function
    Public Overrides Function LogaRemainDispWrite(ByVal dat As Integer) As Integer

    End Function
    Public Overrides Function LoggerPointerRead() As Integer

    End Function

    Public Overrides Function SubBoardWrite() As Integer

    End Function

    Public Overrides Function ConvInfoRead(ByVal No As Integer) As Integer

    End Function

    Public Overrides Function ConvInfoWrite(ByVal No As Integer, ByVal Warn As Single, ByVal Alarm As Single, ByVal Ratio As Single, ByVal type As Integer) As Integer
    End Function

    Public Overrides Function OtherEVRead() As Integer

    End Function

    Public Overrides Function OtherEVWrite(ByVal dat As Integer) As Integer

    End Function

    Public Overrides Function LogoDispRead() As Integer
    End Function

    Public Overrides Function LogoDispWrite(ByVal dat As Integer) As Integer

    End Function

    Public Overrides Function GasNameDispRead() As Integer
    End Function


    Public Overrides Function GasNameDispWrite(ByVal dat As Integer) As Integer
    End Function

    Public Overrides Function DateTimeDispRead() As Integer

    End Function

    Public Overrides Function DateTimeDispWrite(ByVal dat As Integer) As Integer

    End Function

    Public Overrides Function UserLogoRead() As Integer

    End Function
    Public Overrides Function UserLogoWrite(ByVal dat As String) As Integer

    End Function

    Public Overrides Function OxyAlarmTypeRead() As Integer

    End Function

    Public Overrides Function OxyAlarmTypeWrite(ByVal OxyAlarmType As Integer) As Integer

    End Function

    Public Overrides Function BumpFuncRead() As Integer
    End Function
    ''' <summary>
    ''' Declared without Overrides, so this is an ordinary public member of EAGLE3 rather than a
    ''' BaseDevice override. Like its neighbours, it returns 0.
    ''' </summary>
    Public Function BumpFuncWrite(ByVal dat As Integer) As Integer

    End Function
    Public Overrides Function catOnOffRead() As Integer

    End Function
    Public Overrides Function catOnOffWrite(ByVal data1 As Integer) As Integer

    End Function

    Public Overrides Function FirstAlarmRead() As Integer

    End Function

    Public Overrides Function FirstAlarmWrite(ByVal sensorValue() As Single) As Integer

    End Function

    Public Overrides Function SecondAlarmRead() As Integer

    End Function

    Public Overrides Function SecondAlarmWrite(ByVal sensorValue() As Single) As Integer

    End Function
    ''' <summary>
    ''' Exposes the m_ThirdAlarm field without any read or write of its own.
    ''' </summary>
    ReadOnly Property ThirdAlarm() As StructureCommandResponse2
        Get
            Return m_ThirdAlarm
        End Get
    End Property
    Public Overrides Function STELAlarmRead() As Integer

    End Function
    Public Overrides Function STELAlarmWrite(ByVal sensorValue() As Single) As Integer

    End Function

    Public Overrides Function TWAAlarmRead() As Integer
    End Function
    Public Overrides Function TWAAlarmWrite(ByVal sensorValue() As Single) As Integer

    End Function

    ''' <summary>
    ''' SeqNo and GasNo together identify one timestamped event code for one gas.
    ''' </summary>
    Private Structure GasAlarmValuesType
        Dim SeqNo As Long
        Dim GasNo As Integer
        Dim Dates As Date
        Dim Events As Integer
    End Structure

    ''' <summary>
    ''' The lo/hi Long pairs keep separate LEL, ppm and vol bounds alongside the identifying strings
    ''' and timing counters of an interval log header.
    ''' </summary>
    Private Structure GasIntervalBaseInfoType
        Dim Names As String
        Dim LogNo As Long
        Dim Dates As Date
        Dim Last As Date

        Dim UserID As String
        Dim StationID As String
        Dim SerialNo As String
        Dim FolderID As String

        Dim Interval As Long
        Dim Sampling As Integer
        Dim BarHole As Boolean
        Dim Dcount As Long
        Dim LunchBreak As Integer
        Dim A1H As Integer
        Dim SDMSerialNo As String
        Dim LEL_lo As Long
        Dim LEL_hi As Long
        Dim ppm_lo As Long
        Dim ppm_hi As Long
        Dim vol_lo As Long
        Dim vol_hi As Long
    End Structure

    Private Structure LastIDType
        Dim UserID As String
        Dim StationID As String
        Dim SerialNo As String
    End Structure

    Private Structure ChangeSettingType
        Dim SeqNo As Long
        Dim ChangeDate As Date
        Dim Pno As String
        Dim SettingData As String
    End Structure

    ''' <summary>
    ''' One timestamped record holding six per-gas event codes, Gas1Event to Gas6Event, plus a base
    ''' date and a shared text field.
    ''' </summary>
    Private Structure GasIntervalEventType
        Dim SeqNo As Long
        Dim Dates As Date
        Dim Gas1Event As Integer
        Dim Gas2Event As Integer
        Dim Gas3Event As Integer
        Dim Gas4Event As Integer
        Dim Gas5Event As Integer
        Dim Gas6Event As Integer
        Dim BaseDate As Date
        Dim CommonData As String
    End Structure

    Private Structure SnapValuesType
        Dim SeqNo As Long
        Dim Values As Single
        Dim Events As Integer
    End Structure

    ''' <summary>
    ''' Per-gas summary of an interval log: the scale and alarm settings, Avr/Max/Min with the times
    ''' of the extremes, and the IR high-range settings.
    ''' </summary>
    Friend Structure GasIntervalListDataType
        Dim Names As String
        Dim FullScale As Single
        Dim Digit As Single
        Dim Points As Integer
        Dim Units As String
        Dim Avr As Single
        Dim Max As Single
        Dim Min As Single
        Dim MaxDate As Date
        Dim MinDate As Date
        Dim Enabled As Boolean
        Dim Warning As Single
        Dim Alarm As Single
        Dim AlarmH As Single
        Dim Stel As Single
        Dim Twa As Single
        Dim Ratio As Single
        Dim IR_Hi_Chg As Single
        Dim IR_Hi_Point As Integer
        Dim IR_Hi_FullScale As Single
        Dim IR_Hi_Unit As String
        Dim CanInsert As Boolean
        Dim Upper_Limit As Single
    End Structure

    '-------------------------------------------------------

    Friend Function StationList2Csv(ByVal sep As String) As String

        Dim ret As String = ""
        For iCnt = 0 To 127
            ret &= (iCnt + 1).ToString & sep & StationID.Read.List(iCnt) & vbCrLf
        Next

        Return ret
    End Function
    ''' <summary>
    ''' Reads Sstr line by line and stores the second sep-separated field of each line into
    ''' StationID.Read.List, starting at slot 0. The number in the first field is ignored, so slots
    ''' are filled in line order. Text after the last CrLf is never read.
    ''' </summary>
    Private Sub Csv2StationList(ByVal sep As String, ByVal Sstr As String)
        Dim s() As String
        Dim cnt As Integer = 0
        While True
            Dim seppos As Integer = InStr(Sstr, vbCrLf)
            ' InStr is 1-based and returns 0 when there is no CrLf, which is what ends the loop.
            ' An empty Sstr leaves the list unchanged.
            If seppos = 0 Then Exit While
            ' Takes the characters before the CR, so IdStr holds the line without its terminator.
            Dim IdStr As String = Mid(Sstr, 1, seppos - 1)
            s = IdStr.Split(sep)
            ' Each line needs at least one sep, otherwise s(1) is out of range and an exception
            ' ends the parse with the earlier slots already written.
            Me.StationID.Read.List(cnt) = s(1)
            cnt += 1
            Sstr = Mid(Sstr, seppos + 1)
        End While
    End Sub

    ''' <summary>
    ''' Same layout as StationList2Csv, built from UserID.Read.List: 128 lines of number, sep, text
    ''' and CrLf.
    ''' </summary>
    Friend Function UserList2Csv(ByVal sep As String) As String

        Dim ret As String = ""
        For iCnt = 0 To 127
            ret &= (iCnt + 1).ToString & sep & UserID.Read.List(iCnt) & vbCrLf
        Next

        Return ret
    End Function
    ''' <summary>
    ''' Same parsing as Csv2StationList, writing into UserID.Read.List in line order.
    ''' </summary>
    Private Sub Csv2UserList(ByVal sep As String, ByVal Ustr As String)
        Dim s() As String
        Dim cnt As Integer = 0
        While True
            Dim seppos As Integer = InStr(Ustr, vbCrLf)
            If seppos = 0 Then Exit While
            Dim IdStr As String = Mid(Ustr, 1, seppos - 1)
            s = IdStr.Split(sep)
            Me.UserID.Read.List(cnt) = s(1)
            cnt += 1
            ' Stops as soon as every slot of the list has been filled, so extra lines in Ustr are
            ' never written past the end of the list.
            If cnt = Me.UserID.Read.List.Length Then Exit While
            Ustr = Mid(Ustr, seppos + 1)
        End While
    End Sub

    ''' <summary>
    ''' Writes LIData rows 0 to 4, columns 1 to 29, giving 145 lines. Column 0 is not written. Each
    ''' line is the column index, then the 20 LIType fields in declaration order, each preceded by
    ''' sep, then CrLf. The index restarts at 1 for every row, so a reader must count 29 lines per
    ''' row to know which row a line belongs to.
    ''' </summary>
    Private Function GasTable2Csv(ByVal sep As String) As String
        Dim ret As String = ""
        For j = 0 To 4

            For i = 1 To 29

                ' The & operator converts the numbers with the current culture. Where the decimal
                ' separator is a comma, a sep of "," can clash with values such as 0.5 written as
                ' "0,5".
                ret &= i
                ret &= sep & LIData(j, i).Name3
                ret &= sep & LIData(j, i).Name
                ret &= sep & LIData(j, i).FullScale
                ret &= sep & LIData(j, i).Digit
                ret &= sep & LIData(j, i).Point
                ret &= sep & LIData(j, i).Unit
                ret &= sep & LIData(j, i).Warn
                ret &= sep & LIData(j, i).Alarm
                ret &= sep & LIData(j, i).AlarmH
                ret &= sep & LIData(j, i).Stel
                ret &= sep & LIData(j, i).Twa
                ret &= sep & LIData(j, i).AutoCal
                ret &= sep & LIData(j, i).AlarmLoLimit
                ret &= sep & LIData(j, i).AlarmHiLimit
                ret &= sep & LIData(j, i).StelLoLimit
                ret &= sep & LIData(j, i).StelHiLimit
                ret &= sep & LIData(j, i).TWALoLimit
                ret &= sep & LIData(j, i).TWAHiLimit
                ret &= sep & LIData(j, i).CalLoLimit
                ret &= sep & LIData(j, i).CalHiLimit
                ret &= vbCrLf
            Next
        Next

        Return ret
    End Function

    ''' <summary>
    ''' Writes 29 lines, one per index 1 to 29. Each line is the index, sep and LP_IsobutaneNO(i).
    ''' Index 0 is skipped, as in GasTable2Csv.
    ''' </summary>
    Private Function Isobutane2Csv(ByVal sep As String) As String
        Dim ret As String = ""

        For i = 1 To 29

            ret &= i
            ret &= sep & LP_IsobutaneNO(i)
            ret &= vbCrLf
        Next

        Return ret
    End Function

    ''' <summary>
    ''' Values after NON count up by one from 0, so OSS is 10 and SHS is 11. Inserting a member in
    ''' the middle shifts every later value, and with it any number stored or compared against them.
    ''' </summary>
    Public Enum enumSensorType
        NON = 0 '0
        NCR       '1
        OXY       '2
        TOX         '3
        CPCO       '4
        CPH2       '5
        TE       '6
        DES        '7
        ESS    '8
        PIS       '9
        OSS
        SHS
    End Enum

End Class
