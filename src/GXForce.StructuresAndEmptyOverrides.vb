' Defines the gas-table row type, several logging and response record structures, and the station,
' user, gas-table and isobutane CSV export/import helpers for this device. Most of the base-device
' read/write overrides here have empty bodies, so each returns 0, the Integer default, and sends
' nothing. GetTableNo links two shared tables: it looks up the gas's current name, full scale and
' unit in AllGasData and finds the matching column of LIData. The CSV helpers read and write the
' shared StationID, UserID, LIData and LP_IsobutaneNO tables.
Option Strict Off
Option Explicit On
Imports System.Math

Partial Public Class GXForce
    Inherits BaseDevice

    ''' <summary>
    ''' Backing field for the read-only ThirdAlarm property; the property returns this field as it
    ''' stands, and nothing in this class part assigns it.
    ''' </summary>
    Protected m_ThirdAlarm As BaseCommunication.StructureCommandResponse2

    ''' <summary>
    ''' One column of the gas table held in LIData. GetTableNo matches a column on Name, FullScale
    ''' and Unit, and GasTable2Csv writes every field in the order declared here, so adding or
    ''' moving a field changes the CSV column layout.
    ''' </summary>
    Friend Structure LIType
        Dim Name3 As String
        Dim Name As String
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
    ''' Returns the index of the first LIData column, in row GasIndex, whose name, full scale and
    ''' unit all equal the gas's current values in AllGasData. For example, if columns 3 and 7 both
    ''' match, the result is 3. If nothing matches, the result stays 0, which callers cannot tell
    ''' apart from a real match in column 0.
    ''' </summary>
    Public ReadOnly Property GetTableNo(ByVal GasIndex As Integer) As Integer
        Get
            Dim isFound As Boolean = False
            Dim tableNo As Integer = 0
            Dim i As Integer

            ' UBound with dimension 2 gives the last column index of LIData, and For includes that
            ' bound, so every column is scanned.
            For i = 0 To UBound(LIData, 2)
                If AllGasData.Read.GasName(GasIndex) = LIData(GasIndex, i).Name Then
                    ' Full scale is compared with exact Single equality, so both tables must hold
                    ' the identical value, not just a close one.
                    If AllGasData.Read.FullScale(GasIndex) = LIData(GasIndex, i).FullScale Then
                        If AllGasData.Read.Unit(GasIndex) = LIData(GasIndex, i).Unit Then
                            tableNo = i
                            isFound = True
                            Exit For
                        End If
                    End If
                End If
            Next
            Return tableNo
        End Get
    End Property

    ''' <summary>
    ''' Each override with an empty body returns 0, the Integer default, and has no other effect;
    ''' callers going through BaseDevice receive that 0 as the result of the command.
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
    ''' Gives the same 0 result as the empty overrides, but spelled out explicitly.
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
    ''' Declared without Overrides, so calls made through a BaseDevice reference do not dispatch to
    ''' this method; only calls on a GXForce-typed reference reach it, and it returns 0.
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
    ''' Exposes m_ThirdAlarm as it stands. There is no matching ThirdAlarmRead or ThirdAlarmWrite in
    ''' this part.
    ''' </summary>
    Public ReadOnly Property ThirdAlarm() As BaseCommunication.StructureCommandResponse2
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
    ''' Builds 128 CRLF-terminated lines of the form number, separator, station ID, numbering from
    ''' 1. For example, with sep "," and List(0) "A", the first line is "1,A". StationID.Read.List
    ''' must have at least 128 entries, or indexing throws.
    ''' </summary>
    Friend Function StationList2Csv(ByVal sep As String) As String
        Dim i As Integer
        Dim Sstr As String

        Sstr = ""
        For i = 0 To 127
            ' The + is evaluated before &, so i + 1 is added as a number first and then converted
            ' to text.
            Sstr = Sstr & i + 1 & sep & StationID.Read.List(i) & vbCrLf
        Next
        Return Sstr

    End Function
    ''' <summary>
    ''' Reverses StationList2Csv. It takes only field 1 of each line as the station ID, ignores the
    ''' number in field 0, and fills List from index 0 in line order. Each line needs at least one
    ''' separator so that s(1) exists. Only CRLF-terminated lines are read, so text after the last
    ''' CRLF is dropped.
    ''' </summary>
    Private Sub Csv2StationList(ByVal sep As String, ByVal Sstr As String)
        Dim s() As String
        Dim p As Integer
        Dim n As Integer

        n = 0
        Do
            ' InStr is 1-based and returns 0 when no CRLF remains, which ends the loop.
            p = InStr(Sstr, vbCrLf)
            If p = 0 Then
                Exit Do
            End If
            s = Mid(Sstr, 1, p - 1).Split(sep)
            StationID.Read.List(n) = s(1)
            n += 1
            ' Resumes at p + 1, the LF of the CRLF pair, so each later line begins with an LF.
            ' That LF falls into the ignored number field.
            Sstr = Mid(Sstr, p + 1)
        Loop
    End Sub
    Friend Function UserList2Csv(ByVal sep As String) As String
        Dim i As Integer
        Dim Sstr As String

        Sstr = ""
        For i = 0 To 127
            Sstr = Sstr & i + 1 & sep & UserID.Read.List(i) & vbCrLf
        Next
        Return Sstr

    End Function
    ''' <summary>
    ''' Same parsing as Csv2StationList, but it stops once every slot of UserID.Read.List is filled,
    ''' so extra lines in Ustr are ignored.
    ''' </summary>
    Private Sub Csv2UserList(ByVal sep As String, ByVal Ustr As String)
        Dim s() As String
        Dim p As Integer
        Dim n As Integer

        n = 0
        Do
            p = InStr(Ustr, vbCrLf)
            If p = 0 Then
                Exit Do
            End If
            s = Mid(Ustr, 1, p - 1).Split(sep)
            UserID.Read.List(n) = s(1)
            n = n + 1
            ' The check comes after the increment. With a 128-entry list, the loop exits right
            ' after storing index 127, and the remaining text is not trimmed or read.
            If n = UserID.Read.List.Length Then Exit Do
            Ustr = Mid(Ustr, p + 1)
        Loop
    End Sub


    ''' <summary>
    ''' Writes 5 rows × 29 gas numbers, which is 145 lines, from LIData. Column 0 of each row is
    ''' skipped because gn starts at 1. Each line starts with gn and not with the row, so the
    ''' numbers 1–29 repeat for each row and only the line order shows which row a line came from.
    ''' </summary>
    Private Function GasTable2Csv(ByVal sep As String) As String
        Dim ch As Integer
        Dim gn As Integer
        Dim Sstr As String

        Sstr = ""
        For ch = 0 To 4
            For gn = 1 To 29
                ' Single values are turned into text by string concatenation, which uses the
                ' current culture's number format.
                Sstr &= gn
                Sstr = Sstr & sep & LIData(ch, gn).Name3
                Sstr = Sstr & sep & LIData(ch, gn).Name
                Sstr = Sstr & sep & LIData(ch, gn).FullScale
                Sstr = Sstr & sep & LIData(ch, gn).Digit
                Sstr = Sstr & sep & LIData(ch, gn).Point
                Sstr = Sstr & sep & LIData(ch, gn).Unit
                Sstr = Sstr & sep & LIData(ch, gn).Warn
                Sstr = Sstr & sep & LIData(ch, gn).Alarm
                Sstr = Sstr & sep & LIData(ch, gn).AlarmH
                Sstr = Sstr & sep & LIData(ch, gn).Stel
                Sstr = Sstr & sep & LIData(ch, gn).Twa
                Sstr = Sstr & sep & LIData(ch, gn).AutoCal
                Sstr = Sstr & sep & LIData(ch, gn).AlarmLoLimit
                Sstr = Sstr & sep & LIData(ch, gn).AlarmHiLimit
                Sstr = Sstr & sep & LIData(ch, gn).StelLoLimit
                Sstr = Sstr & sep & LIData(ch, gn).StelHiLimit
                Sstr = Sstr & sep & LIData(ch, gn).TWALoLimit
                Sstr = Sstr & sep & LIData(ch, gn).TWAHiLimit
                Sstr = Sstr & sep & LIData(ch, gn).CalLoLimit
                Sstr = Sstr & sep & LIData(ch, gn).CalHiLimit
                ' Every line, including the last one, ends in CRLF, matching the line format that
                ' the Csv2 parsers here expect.
                Sstr = Sstr & vbCrLf
            Next gn
        Next ch
        Return Sstr

    End Function

    ''' <summary>
    ''' Writes 29 lines pairing each gas number 1–29 with its LP_IsobutaneNO entry; index 0 is not
    ''' written.
    ''' </summary>
    Private Function Isobutane2Csv(ByVal sep As String) As String
        Dim gn As Integer
        Dim Sstr As String

        Sstr = ""
        For gn = 1 To 29
            Sstr &= gn
            Sstr = Sstr & sep & LP_IsobutaneNO(gn)
            Sstr = Sstr & vbCrLf
        Next gn
        Return Sstr

    End Function

    ''' <summary>
    ''' Record of one settings change: a sequence number, the change time, and two text fields kept
    ''' as plain strings.
    ''' </summary>
    Private Structure ChangeSettingType
        Dim SeqNo As Long
        Dim ChangeDate As DateTime
        Dim Pno As String
        Dim SettingData As String
    End Structure

    ''' <summary>
    ''' Record tying a gas number and time to an integer event code, keyed by SeqNo.
    ''' </summary>
    Private Structure GasAlarmValuesType
        Dim SeqNo As Long
        Dim GasNo As Integer
        Dim Dates As DateTime
        Dim Events As Integer
    End Structure

    ''' <summary>
    ''' Header-style record for an interval log: identifiers as strings, timing fields, and paired
    ''' lo/hi Long ranges for the LEL, ppm and vol groups.
    ''' </summary>
    Private Structure GasIntervalBaseInfoType
        Dim Names As String
        Dim LogNo As Long
        Dim Dates As DateTime
        Dim Last As DateTime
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

    ''' <summary>
    ''' Interval event record with one event code per gas for four gases, plus a base date and a
    ''' common text field.
    ''' </summary>
    Private Structure GasIntervalEventType
        Dim SeqNo As Long
        Dim Dates As DateTime
        Dim Gas1Event As Integer
        Dim Gas2Event As Integer
        Dim Gas3Event As Integer
        Dim Gas4Event As Integer
        Dim BaseDate As DateTime
        Dim CommonData As String
    End Structure

    ''' <summary>
    ''' Friend, so other code in the assembly can use it. It combines a gas's display settings, its
    ''' statistics (average, maximum and minimum with their times) and its alarm levels, with a
    ''' separate high-range group for the IR fields.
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
        Dim MaxDate As DateTime
        Dim MinDate As DateTime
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

    ''' <summary>
    ''' Holds the user, station and serial identifiers as three strings.
    ''' </summary>
    Private Structure LastIDType
        Dim UserID As String
        Dim StationID As String
        Dim SerialNo As String
    End Structure

    ''' <summary>
    ''' The five alarm levels sit in the nested Resdata structure and are reached through R, for
    ''' example value.R.Stel.
    ''' </summary>
    Public Structure ResponseA7
        Dim R As Resdata
        Public Structure Resdata
            Dim Warning As Single
            Dim Alarm As Single
            Dim AlarmH As Single
            Dim Stel As Single
            Dim Twa As Single
        End Structure
    End Structure

    ''' <summary>
    ''' Holds one sampled value with its sequence number and event code.
    ''' </summary>
    Private Structure SnapValuesType
        Dim SeqNo As Long
        Dim Values As Single
        Dim Events As Integer
    End Structure

    ''' <summary>
    ''' Three integer settings grouped under the Leak names; the structure has no behaviour of its
    ''' own.
    ''' </summary>
    Public Structure WBStructure
        Dim LeakOnOff As Integer
        Dim LeakFS As Integer
        Dim LeakBuzzer As Integer
    End Structure

End Class
