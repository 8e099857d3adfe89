' Part of the NineK device class that gathers data layouts, a gas-table lookup, CSV helpers and a
' large set of BaseDevice overrides that do nothing. The Private and Friend structures describe
' records for setting changes, alarm events, interval logs and per-gas table entries. The Public
' Response structures give the shapes of parsed command replies, built from BaseCommunication
' range and byte types. GetTableNo and the CSV helpers read shared instance state (LIData,
' AllGasData, StationID, UserID and LP_IsobutaneNO), so that state must be filled before they are
' called. The overrides with empty bodies return the Integer default of 0 without doing any work,
' so callers going through BaseDevice can invoke them on this class with no effect.
Partial Public Class NineK
    Inherits BaseDevice

#Region " Structure definitions (not used in 9000 variants ) "
    ' ### Not Use 9000 Variants ###
    Private Structure ChangeSettingType
        ''' <summary>
        ''' Settings-change record: a sequence number and change time paired with a Pno string and
        ''' the setting data as a string; Private, so only NineK code can build one.
        ''' </summary>
        Public SeqNo As Long
        Public ChangeDate As System.DateTime
        Public Pno As String
        Public SettingData As String
    End Structure

    ''' <summary>
    ''' Alarm event record keyed by sequence number, holding the gas index, the time and an integer
    ''' event value.
    ''' </summary>
    Private Structure GasAlarmValuesType
        Public SeqNo As Long
        Public GasNo As Integer
        Public Dates As System.DateTime
        Public Events As Integer
    End Structure

    ''' <summary>
    ''' Header of an interval log: identity strings, log number, first and last times, interval and
    ''' sampling settings, plus Long lo/hi pairs; Long is 64-bit, so these fields hold values beyond
    ''' Integer range.
    ''' </summary>
    Private Structure GasIntervalBaseInfoType
        Public Names As String
        Public LogNo As Long
        Public Dates As System.DateTime
        Public Last As System.DateTime
        Public UserID As String
        Public StationID As String
        Public SerialNo As String
        Public FolderID As String
        Public Interval As Long
        Public Sampling As Integer
        Public BarHole As Boolean
        Public Dcount As Long
        Public LunchBreak As Integer
        Public A1H As Integer
        Public SDMSerialNo As String
        Public LEL_lo As Long ' This is the differences from 9000E.
        Public LEL_hi As Long ' This is the differences from 9000E.
        Public ppm_lo As Long ' This is the new from 9000E.
        Public ppm_hi As Long ' This is the new from 9000E.
        Public vol_lo As Long ' This is the new from 9000E.
        Public vol_hi As Long ' This is the new from 9000E.
    End Structure

    ''' <summary>
    ''' Per-sample event record with one integer per gas for up to six gases, where Gas5Event and
    ''' Gas6Event are the R2 additions, plus a base date and a shared string.
    ''' </summary>
    Private Structure GasIntervalEventType
        Public SeqNo As Long
        Public Dates As DateTime
        Public Gas1Event As Integer
        Public Gas2Event As Integer
        Public Gas3Event As Integer
        Public Gas4Event As Integer
        Public Gas5Event As Integer		  'R2
        Public Gas6Event As Integer		  'R2
        Public BaseDate As System.DateTime
        Public CommonData As String
    End Structure

    ''' <summary>
    ''' Friend rather than Private, so code elsewhere in the assembly can hold per-gas list data;
    ''' the readings and levels are Single, so any comparison against them is floating point.
    ''' </summary>
    Friend Structure GasIntervalListDataType
        Public Names As String
        Public FullScale As Single
        Public Digit As Single
        Public Points As Integer
        Public Units As String
        Public Avr As Single
        Public Max As Single
        Public Min As Single
        Public MaxDate As DateTime
        Public MinDate As DateTime
        Public Enabled As Boolean
        Public Warning As Single
        Public Alarm As Single
        Public AlarmH As Single		  'R2
        Public Stel As Single
        Public Twa As Single
        Public Ratio As Single
        Public IR_Hi_Chg As Single
        Public IR_Hi_Point As Integer
        Public IR_Hi_FullScale As Single
        Public IR_Hi_Unit As String
        Public CanInsert As Boolean
        Public Upper_Limit As Single
    End Structure

    ''' <summary>
    ''' Layout of each LIData table entry. GetTableNo matches on Name, FullScale and Unit, and
    ''' GasTable2Csv writes all twenty fields in the declared order, so adding or reordering a field
    ''' changes the CSV columns.
    ''' </summary>
    Friend Structure LIType
        Public Name3 As String
        Public Name As String
        Public FullScale As Single
        Public Digit As Single
        Public Point As Integer
        Public Unit As String
        Public Warn As Single
        Public Alarm As Single
        Public AlarmH As Single		  'R2
        Public Stel As Single
        Public Twa As Single
        Public AutoCal As Single
        Public AlarmLoLimit As Single
        Public AlarmHiLimit As Single
        Public StelLoLimit As Single
        Public StelHiLimit As Single
        Public TWALoLimit As Single
        Public TWAHiLimit As Single
        Public CalLoLimit As Single
        Public CalHiLimit As Single
    End Structure

    ''' <summary>
    ''' Last-used identity triple of user, station and serial number.
    ''' </summary>
    Private Structure LastIDType
        Public UserID As String
        Public StationID As String
        Public SerialNo As String
    End Structure

    ''' <summary>
    ''' Single snapshot value with its sequence number and event code.
    ''' </summary>
    Private Structure SnapValuesType
        Public SeqNo As Long
        Public Values As Single
        Public Events As Integer
    End Structure
#End Region

#Region " Response structure definitions (used 9000 variants ) "

    ''' <summary>
    ''' Panic and man-down settings: two on/off bytes and three UInt16 times, so each time holds 0
    ''' to 65535.
    ''' </summary>
    Public Structure RespAN
        Public PanicOnOff As Byte
        Public ManDownOnOff As Byte
        Public ManDownPre1Time As UInt16
        Public ManDownPre2Time As UInt16
        Public ManDownTime As UInt16
    End Structure

    Public Structure ResponseA4
        ' single gas only has Lower & Upper Dat.
        ' multi gas only has upper dat.
        Public R As Resdata
        ''' <summary>
        ''' Lower and Upper share the BaseCommunication.Range_DispData type, so either can be filled
        ''' or left at its default as the comment above describes.
        ''' </summary>
        Public Structure Resdata
            Public Lower As BaseCommunication.Range_DispData
            Public Upper As BaseCommunication.Range_DispData
        End Structure
    End Structure

    ''' <summary>
    ''' One range/display value per alarm level, with the R2 high alarm (AlarmH) beside warning,
    ''' alarm, STEL and TWA.
    ''' </summary>
    Public Structure ResponseA7
        Public R As Resdata
        Public Structure Resdata
            Public Warning As BaseCommunication.Range_DispData
            Public Alarm As BaseCommunication.Range_DispData
            Public AlarmH As BaseCommunication.Range_DispData
            Public Stel As BaseCommunication.Range_DispData
            Public Twa As BaseCommunication.Range_DispData
        End Structure
    End Structure

    ''' <summary>
    ''' Same field layout as ResponseA4.Resdata but a distinct type, so values must be copied field
    ''' by field between the two.
    ''' </summary>
    Public Structure ResponseB9
        Public R As Resdata
        Public Structure Resdata
            Public Lower As BaseCommunication.Range_DispData
            Public Upper As BaseCommunication.Range_DispData
        End Structure
    End Structure

    Public Structure ResponseDN
        Public R As Resdata
        Public Structure Resdata
            ''' <summary>
            ''' Ch is declared without a size, so it is Nothing in a new ResponseDN until an array
            ''' is assigned; check it or allocate it before indexing.
            ''' </summary>
            Public Ch() As BaseCommunication.Range_DispData
            Public CP As String
        End Structure
    End Structure

    ''' <summary>
    ''' Per-channel description: each Resp carries a high and a low Resp2 range (full scale, digit,
    ''' unit, decimal point), a DoubleRange byte and a sensor type from enumSensorType; Ch starts as
    ''' Nothing.
    ''' </summary>
    Public Structure ResponseGJ
        Public R As Resp0
        Public Structure Resp0
            Public Ch() As Resp
        End Structure
        Public Structure Resp
            Public GasName3 As String
            Public GasName As String
            Public Hi As Resp2
            Public Lo As Resp2
            Public DoubleRange As Byte
            Public SensorType As enumSensorType
        End Structure
        Public Structure Resp2
            Public FullScale As Single
            Public Digit As Single
            Public Unit As String
            Public Point As Byte
        End Structure
    End Structure

    ''' <summary>
    ''' List entries keep raw integer widths, UInt16 for full scale and alarm levels and UInt32 for
    ''' the three ratios, unlike the Single values in ResponseGJ; no scaling is applied inside this
    ''' structure.
    ''' </summary>
    Public Structure ResponseL9
        Public R As Resp0
        Public Structure Resp0
            Public List() As Resp
        End Structure
        Public Structure Resp
            Public GasName3 As String
            Public GasName As String
            Public FullScale As UInt16
            Public UnitCode As Byte
            Public Digit As Byte
            Public Point As Byte
            Public Warning As UInt16
            Public Alarm As UInt16
            Public AlarmH As UInt16
            Public ratioISO As UInt32
            Public ratioIEC As UInt32
            Public ratioSTN As UInt32
            Public BaseGasFlag As Byte
        End Structure

    End Structure

    ''' <summary>
    ''' Lower and upper values are held as BaseCommunication.ByteCh, not as range/display data like
    ''' the neighbouring replies.
    ''' </summary>
    Public Structure ResponseLY
        Public R As Resdata
        Public Structure Resdata
            Public Lower As BaseCommunication.ByteCh
            Public Upper As BaseCommunication.ByteCh
        End Structure
    End Structure

    ''' <summary>
    ''' Three raw bytes, kept exactly as the reply gives them.
    ''' </summary>
    Public Structure ResponseM9
        Public R As Res
        Public Structure Res
            Public NC_TE As Byte
            Public SH_SM1 As Byte
            Public SH_SM2 As Byte
        End Structure
    End Structure

    ''' <summary>
    ''' Days is UInt16 (0 to 65535) and the display, past-due action and on/off settings are bytes.
    ''' </summary>
    Public Structure ResponseMR
        Public R As Resdata
        Public Structure Resdata
            Public Days As UInt16
            Public Disp As Byte
            Public PastDueAct As Byte
            Public OnOff As BaseCommunication.ByteCh
        End Structure
    End Structure

    ''' <summary>
    ''' All three reply values are kept as strings, with no numeric parsing.
    ''' </summary>
    Public Structure ResponsePSV
        Public R As PSV
        Public Structure PSV
            Public PNO As String
            Public SUM As String
            Public VER As String
        End Structure
    End Structure

    ''' <summary>
    ''' Lower and upper limits, each as a range/display value.
    ''' </summary>
    Public Structure ResponseS4
        Public R As Resdata
        Public Structure Resdata
            Public LimitLower As BaseCommunication.Range_DispData
            Public LimitUpper As BaseCommunication.Range_DispData
        End Structure
    End Structure

    Public Structure ResponseSA
        Public R As BaseCommunication.Range_DispData
    End Structure

    ''' <summary>
    ''' Leak settings held as Integer, not Byte as in the response structures.
    ''' </summary>
    Public Structure WBStructure
        Public LeakOnOff As Integer
        Public LeakFS As Integer
        Public LeakBuzzer As Integer
    End Structure

#End Region

#Region " FUNCTION "
    ' Table Change
    Public ReadOnly Property GetTableNo(ByVal GasIndex As Integer) As Integer
        Get
            ' Starts at 0, so the result is 0 both when column 0 matches and when no column
            ' matches at all.
            Dim GasTableNo As Integer = 0
            Dim FND As Boolean = False
            Dim C As Integer
            Dim CT As Integer = 0

            ' Scans every column of row GasIndex and stops at the first column whose Name,
            ' FullScale and Unit all equal what AllGasData reports for that gas; FullScale is
            ' compared with =, so it must be exactly equal. Example: if columns 3 and 7 both
            ' match, 3 is returned.
            For C = CT To UBound(LIData, 2)
                If AllGasData.Read.GasName(GasIndex) = LIData(GasIndex, C).Name AndAlso AllGasData.Read.FullScale(GasIndex) = LIData(GasIndex, C).FullScale AndAlso AllGasData.Read.Unit(GasIndex) = LIData(GasIndex, C).Unit Then
                    GasTableNo = C
                    FND = True
                    Exit For
                End If
            Next

            ' GasIndex must be a valid index both into the AllGasData arrays and into LIData's
            ' first dimension, or the lookup throws.
            Return GasTableNo
        End Get
    End Property

    ''' <summary>
    ''' A Function with no Return yields the Integer default, so this and every other empty override
    ''' in this file returns 0 and performs no device work.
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
    ''' Returns 0 explicitly, the same value the empty overrides return implicitly.
    ''' </summary>
    Public Overrides Function GasCalibrationCheck2() As Integer
        'NO DESIGN
        Return 0
    End Function

    Public Overrides Function ConfirmationBeepRead() As Integer
    End Function

    Public Overrides Function ConfirmationBeepWrite(ByVal typ As Integer) As Integer
    End Function

    Public Overrides Function LBModeRead() As Integer
    End Function

    ''' <summary>
    ''' None of the three arguments is read, so any values are accepted and the call still returns
    ''' 0.
    ''' </summary>
    Public Overrides Function LBModeWrite(ByVal LBMenu As Integer, _
                                          ByVal BarTime As Integer, ByVal LeakBuzzer As Integer) As Integer
    End Function

    Public Overrides Function AlarmSilenceOnOffRead() As Integer
    End Function

    Public Overrides Function AlarmSilenceOnOffWrite(ByVal isOn As Integer) As Integer
    End Function

    Public Overrides Function PIDNameRead(ByVal No As Integer) As Integer
    End Function

    Public Overrides Function PIDNameWrite(ByVal No As Integer, ByVal lname As String, _
                                           ByVal sname As String) As Integer
    End Function

    Public Overrides Function AlrRangeOnOffRead() As Integer
    End Function

    Public Overrides Function AlrRangeOnOffWrite(ByVal Oxy As Integer, ByVal H2s As Integer, ByVal Co As Integer) As Integer
    End Function

    Public Overrides Function ppmRangeRead() As Integer
    End Function

    Public Overrides Function ppmRangeWrite(ByVal isppm As Integer) As Integer
    End Function

    ' [API_N001.0/4500_Dip_B/W] Add DataLogClear Read/Write Command
    Public Overrides Function DataLogClearRead() As Integer
    End Function
    Public Overrides Function DataLogClearWrite(ByVal isOn As Integer) As Integer
    End Function

    ' [REV.K007.1/7500] Add ShDry Read/Write Command
    Public Overrides Function ShDryRead() As Integer
    End Function
    Public Overrides Function ShDryWrite(ByVal isDry As Integer) As Integer
    End Function

    ' [REV.K008.1/7500] Add BatteryDisp Read/Write Command
    Public Overrides Function BatteryWrite(ByVal dat As Integer) As Integer
    End Function

    Public Overrides Function CATAlarmRead() As Integer
    End Function

    ''' <summary>
    ''' The sensorValue array is never read, so Nothing or an array of any length is accepted.
    ''' </summary>
    Public Overrides Function CATAlarmWrite(ByVal sensorValue() As Single) As Integer
    End Function

    Public Overrides Function SubADValueRead() As Integer
    End Function

	Public Overrides Function Station_UserRead() As Integer 'REV.K006.0/7500
	End Function

	Public Overrides Function Station_UserWrite(ByVal Station As Integer, ByVal User As Integer) As Integer 'REV.K006.0/7500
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

    ''' <summary>
    ''' Neither dat nor the Subdat array is read; the call always returns 0.
    ''' </summary>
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

    'REV.K000.0/7500
    Public Overrides Function PreDefConvWrite(ByVal No As Integer, _
                                              ByVal lname As String, _
                                              ByVal sname As String, _
                                              ByVal factor As Single) As Integer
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

    ' REV.K00?.0
    Public Overrides Function CatMeH2DAWrite(ByVal CATData As Integer, ByVal MEData As Integer, ByVal H2Data As Integer) As Integer
    End Function

    Public Overrides Function CatMeZeroDARead() As Integer
    End Function

    Public Overrides Function MEZeroSpanRead() As Integer
    End Function

    ''' <summary>
    ''' Nothing is saved here; like the restore call below, it returns 0 at once.
    ''' </summary>
    Public Overrides Function FactorySaveSetWrite() As Integer
    End Function

    Public Overrides Function FactoryRestoreWrite() As Integer
    End Function

    Public Overrides Function PIDLowRead(ByVal No As Integer) As Integer
    End Function

    ''' <summary>
    ''' All eleven arguments are ignored, so the result is 0 whatever range values are passed.
    ''' </summary>
    Public Overrides Function PIDLowWrite(ByVal No As Integer, ByVal Digit As Single, ByVal Point As Integer, ByVal Unit As Integer, _
                                          ByVal FullScale As Single, ByVal Warn As Single, ByVal Alarm As Single, ByVal Stel As Single, _
                                          ByVal Twa As Single, ByVal AutoCal As Single, ByVal Factor As Single) As Integer
    End Function

    Public Overrides Function PIDHighRead(ByVal No As Integer) As Integer
    End Function

    Public Overrides Function PIDHighWrite(ByVal No As Integer, ByVal Digit As Single, ByVal Point As Integer, ByVal Unit As Integer, _
                                           ByVal FullScale As Single, ByVal Warn As Single, ByVal Alarm As Single, ByVal Stel As Single, _
                                           ByVal Twa As Single, ByVal AutoCal As Single, ByVal Factor As Single) As Integer
    End Function

    Public Overrides Function MEDispAliveDispRead() As Integer
    End Function

    Public Overrides Function MEDispAliveDispWrite(ByVal MEDisp As Integer, ByVal AliveDisp As Integer) As Integer
    End Function

    Public Overrides Function LogaRemainDispRead() As Integer
    End Function

    Public Overrides Function LogaRemainDispWrite(ByVal dat As Integer) As Integer
    End Function

    ' [REV.K003.0/7500] Add Read/Write Command (LoggerPointer)
    Public Overrides Function LoggerPointerRead() As Integer
    End Function

    Public Overrides Function SubBoardWrite() As Integer
    End Function

    Public Overrides Function ConvInfoRead(ByVal No As Integer) As Integer
    End Function

    Public Overrides Function ConvInfoWrite(ByVal No As Integer, ByVal Warn As Single, _
                                             ByVal Alarm As Single, ByVal Ratio As Single, ByVal type As Integer) As Integer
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

    ' [REV.K007.2/7500] Add 7H1 Read/Write Command (OxyAlarmType)
    Public Overrides Function OxyAlarmTypeRead() As Integer
    End Function
    Public Overrides Function OxyAlarmTypeWrite(ByVal OxyAlarmType As Integer) As Integer
    End Function

    Public Overrides Function BumpFuncRead() As Integer
    End Function

    ''' <summary>
    ''' Declared without Overrides, so a call through a BaseDevice reference does not reach this
    ''' method; it is only called through a NineK reference.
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

    Public ReadOnly Property ThirdAlarm() As BaseCommunication.StructureCommandResponse2
        Get
            ' Exposes the m_ThirdAlarm field read-only; unlike the first and second alarm calls,
            ' this is a property and not an override.
            Return m_ThirdAlarm
        End Get
    End Property

    Public Overrides Function STELAlarmRead() As Integer
    End Function

    Public Overrides Function STELAlarmWrite(ByVal sensorValue() As Single) As Integer
    End Function

    Public Overrides Function TWAAlarmRead() As Integer
    End Function
    ''' <summary>
    ''' Like TWAAlarmRead above, this returns 0 without using sensorValue.
    ''' </summary>
    Public Overrides Function TWAAlarmWrite(ByVal sensorValue() As Single) As Integer
    End Function

    '----------------------
    'ADO START

    ' #############################
    ' ### Not Use 9000 Variants ###
    ' #############################
#Region " Not Use in 9000 Variants "

    ''' <summary>
    ''' Writes exactly 128 lines numbered from 1, so StationID.Read.List must hold at least 128
    ''' entries.
    ''' </summary>
    Friend Function StationList2Csv(ByVal sep As String) As String
        Dim retStr As String = ""
        ' Example: with sep "," and entry 0 equal to "A", the first line is "1,A" followed by CR
        ' LF.
        For C As Integer = 0 To 127
            retStr &= C + 1 & sep & StationID.Read.List(C) & vbCrLf
        Next
        Return retStr
    End Function

    ''' <summary>
    ''' Reads text in the StationList2Csv format back into StationID.Read.List, filling entries in
    ''' line order starting at 0.
    ''' </summary>
    Private Sub Csv2StationList(ByVal sep As String, ByVal Sstr As String)
        Dim sList() As String
        Dim C As Integer = 0
        Dim I As Integer

        Do
            ' InStr is 1-based and returns 0 when no CR LF is found, so text after the last CR LF
            ' is never read.
            I = InStr(Sstr, vbCrLf)
            If I = 0 Then Exit Do
            Dim src As String = Mid(Sstr, 1, I - 1)
            sList = src.Split(sep)
            ' Only the second field is used, so the line number in field 0 is ignored and each
            ' line must contain at least one separator or sList(1) is out of range.
            StationID.Read.List(C) = CStr(sList(1))
            C += 1
            ' Mid from I + 1 keeps the LF half of the pair, so it ends up at the start of the next
            ' line's first field, which is never read.
            Sstr = Mid(Sstr, I + 1)
        Loop
    End Sub

    ''' <summary>
    ''' Same format as StationList2Csv, 128 lines numbered from 1, built from UserID.Read.List.
    ''' </summary>
    Friend Function UserList2Csv(ByVal sep As String) As String
        Dim retStr As String = ""
        For C As Integer = 0 To 127
            retStr &= C + 1 & sep & UserID.Read.List(C) & vbCrLf
        Next
        Return retStr
    End Function

    ''' <summary>
    ''' Same parsing as Csv2StationList, filling UserID.Read.List in line order.
    ''' </summary>
    Private Sub Csv2UserList(ByVal sep As String, ByVal Ustr As String)
        Dim uList() As String
        Dim C As Integer = 0
        Dim I As Integer

        Do
            I = InStr(Ustr, vbCrLf)
            If I = 0 Then Exit Do
            Dim src As String = Mid(Ustr, 1, I - 1)
            uList = src.Split(sep)
            UserID.Read.List(C) = CStr(uList(1))
            C += 1
            ' Stops once every slot is filled, so any extra lines are ignored instead of indexing
            ' past the end.
            If C = UserID.Read.List.Length Then Exit Do
            Ustr = Mid(Ustr, I + 1)
        Loop
    End Sub

    ''' <summary>
    ''' Writes one line per table entry for rows 0 to 4 and columns 1 to 29, 145 lines in all;
    ''' column 0 is not written.
    ''' </summary>
    Private Function GasTable2Csv(ByVal sep As String) As String
        Dim retStr As String = ""
        Dim No As Integer
        Dim Nom As Integer

        For No = 0 To 4
            For Nom = 1 To 29
                ' Each line starts with the column number and then holds the twenty LIType fields
                ' in declared order; numbers are converted with default string conversion.
                retStr &= Nom
                retStr &= sep & LIData(No, Nom).Name3
                retStr &= sep & LIData(No, Nom).Name
                retStr &= sep & LIData(No, Nom).FullScale
                retStr &= sep & LIData(No, Nom).Digit
                retStr &= sep & LIData(No, Nom).Point
                retStr &= sep & LIData(No, Nom).Unit
                retStr &= sep & LIData(No, Nom).Warn
                retStr &= sep & LIData(No, Nom).Alarm
                retStr &= sep & LIData(No, Nom).AlarmH
                retStr &= sep & LIData(No, Nom).Stel
                retStr &= sep & LIData(No, Nom).Twa
                retStr &= sep & LIData(No, Nom).AutoCal
                retStr &= sep & LIData(No, Nom).AlarmLoLimit
                retStr &= sep & LIData(No, Nom).AlarmHiLimit
                retStr &= sep & LIData(No, Nom).StelLoLimit
                retStr &= sep & LIData(No, Nom).StelHiLimit
                retStr &= sep & LIData(No, Nom).TWALoLimit
                retStr &= sep & LIData(No, Nom).TWAHiLimit
                retStr &= sep & LIData(No, Nom).CalLoLimit
                retStr &= sep & LIData(No, Nom).CalHiLimit
                retStr &= vbCrLf
            Next
        Next

        Return retStr
    End Function

    ''' <summary>
    ''' 29 lines, each holding the index C from 1 to 29 and LP_IsobutaneNO(C); entry 0 is not
    ''' written.
    ''' </summary>
    Private Function Isobutane2Csv(ByVal sep As String) As String
        Dim retStr As String = ""
        For C As Integer = 1 To 29
            retStr &= C
            retStr &= sep & LP_IsobutaneNO(C)
            retStr &= vbCrLf
        Next
        Return retStr
    End Function
#End Region

    '----------------------

#Region " EnumSensorType "
    ''' <summary>
    ''' Members take the implicit values 0 to 11 in order, so NON (0) is the value a new
    ''' ResponseGJ.Resp.SensorType starts with.
    ''' </summary>
    Public Enum enumSensorType
        NON
        NCR
        OXY
        TOX
        CPCO
        CPH2
        TE
        DES
        ESS
        PIS
        OSS
        SHS
    End Enum
#End Region

#End Region
End Class
