' Part of the GX6100 device class that holds its data layouts, a gas-table lookup, CSV conversions
' and its BaseDevice overrides. The structures describe setting changes, logged interval data,
' per-channel gas tables and parsed command replies. LIType rows fill the two-dimensional LIData
' table, which GetTableNo searches and GasTable2Csv writes out. The station and user converters
' turn the first 128 entries of the StationID and UserID lists into numbered lines and read such
' lines back. Most overrides here have empty bodies, so by Visual Basic rules each returns 0, the
' same value GasCalibrationCheck2 returns explicitly.
Partial Public Class GX6100
  Inherits DockingE2.BaseDevice

  ''' <summary>
  ''' Sensor kind codes 0 to 11. Because NON is 0, a new enumSensorType field, such as
  ''' ResponseGJ.Resp.SensorType, starts as NON until a value is assigned.
  ''' </summary>
  Public Enum enumSensorType
    NON = 0
    NCR = 1
    OXY = 2
    TOX = 3
    CPCO = 4
    CPH2 = 5
    TE = 6
    DES = 7
    ESS = 8
    PIS = 9
    OSS = 10
    SHS = 11
  End Enum

#Region "構造体"
  ''' <summary>
  ''' One recorded setting change: a sequence number, when it happened, the Pno it applies to and
  ''' the setting text.
  ''' </summary>
  Private Structure ChangeSettingType
    Public SeqNo As Long
    Public ChangeDate As Date
    Public Pno As String
    Public SettingData As String
  End Structure

  ''' <summary>
  ''' One alarm event of one gas: GasNo selects the gas, Dates holds when it occurred and Events
  ''' holds its integer event code.
  ''' </summary>
  Private Structure GasAlarmValuesType
    Public SeqNo As Long
    Public GasNo As Integer
    Public Dates As Date
    Public Events As Integer
  End Structure

  ''' <summary>
  ''' Header of an interval log. It holds who and where (UserID, StationID, SerialNo, FolderID), the
  ''' time span from Dates to Last, and the sampling settings. It also holds paired lo/hi Long
  ''' values for LEL, ppm and vol.
  ''' </summary>
  Private Structure GasIntervalBaseInfoType
    Public Names As String
    Public LogNo As Long
    Public Dates As Date
    Public Last As Date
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
    Public LEL_lo As Long
    Public LEL_hi As Long
    Public ppm_lo As Long
    Public ppm_hi As Long
    Public vol_lo As Long
    Public vol_hi As Long
  End Structure

  ''' <summary>
  ''' One interval sample with an event code for each of six gases. BaseDate and CommonData are
  ''' carried beside the per-gas codes.
  ''' </summary>
  Private Structure GasIntervalEventType
    Public SeqNo As Long
    Public Dates As Date
    Public Gas1Event As Integer
    Public Gas2Event As Integer
    Public Gas3Event As Integer
    Public Gas4Event As Integer
    Public Gas5Event As Integer
    Public Gas6Event As Integer
    Public BaseDate As Date
    Public CommonData As String
  End Structure

  ''' <summary>
  ''' Per-gas summary for an interval list. It holds the display scale (FullScale, Digit, Points,
  ''' Units), the Avr, Max and Min statistics with the times of Max and Min, and the alarm
  ''' thresholds. The IR_Hi_ fields describe a second, higher range alongside the main one.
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
    Public MaxDate As Date
    Public MinDate As Date
    Public Enabled As Boolean
    Public Warning As Single
    Public Alarm As Single
    Public AlarmH As Single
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
  ''' One row of the LIData gas table. GetTableNo uses Name, FullScale and Unit together as the
  ''' match key. GasTable2Csv writes all twenty fields in declaration order, so adding or reordering
  ''' fields changes the CSV column layout.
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
    Public AlarmH As Single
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
  ''' Inside a Structure, members declared with Dim are Public, so these three fields are as
  ''' accessible as the Public ones in the other structures.
  ''' </summary>
  Private Structure LastIDType
    '最終処理したユーザー、測定場所、通し番号
    Dim UserID As String
    Dim StationID As String
    Dim SerialNo As String
  End Structure

  ''' <summary>
  ''' One snapshot reading: a single value and its event code, keyed by sequence number.
  ''' </summary>
  Private Structure SnapValuesType
    Public SeqNo As Long
    Public Values As Single
    Public Events As Integer
  End Structure

  ''' <summary>
  ''' Three integer settings grouped under Leak names: on/off, full scale and buzzer.
  ''' </summary>
  Public Structure WBStructure
    Public LeakOnOff As Integer
    Public LeakFS As Integer
    Public LeakBuzzer As Integer
  End Structure

  ''' <summary>
  ''' Reply layout with one Resp per channel in R.Ch. The array field is Nothing until it is
  ''' dimensioned, so code that fills it must ReDim R.Ch before indexing.
  ''' </summary>
  Public Structure ResponseGJ
    Structure Resp2
      Public FullScale As Single
      Public Digit As Single
      Public Unit As String
      Public Point As Byte
    End Structure

    ''' <summary>
    ''' Each channel carries a three-letter and a full gas name, two range descriptions (Hi and Lo)
    ''' and a DoubleRange byte beside them.
    ''' </summary>
    Structure Resp
      Public GasName3 As String
      Public GasName As String
      Public Hi As Resp2
      Public Lo As Resp2
      Public DoubleRange As Byte
      Public SensorType As enumSensorType
    End Structure

    ''' <summary>
    ''' Wrapper that exposes the channel array through R, matching the R member of the other
    ''' Response structures.
    ''' </summary>
    Structure Resp0
      Public Ch() As Resp
    End Structure
    Public R As Resp0
  End Structure

  ''' <summary>
  ''' Panic and man-down switches as bytes, plus three man-down times held as unsigned 16-bit
  ''' values.
  ''' </summary>
  Public Structure RespAN
    Public PanicOnOff As Byte
    Public ManDownOnOff As Byte
    Public ManDownPre1Time As UInt16
    Public ManDownPre2Time As UInt16
    Public ManDownTime As UInt16
  End Structure

  ''' <summary>
  ''' Reply with a day count and three byte or ByteCh flags, held under R like the other replies.
  ''' </summary>
  Public Structure ResponseMR
    Structure Resdata
      Public Days As UInt16
      Public Disp As Byte
      Public PastDueAct As Byte
      Public OnOff As ByteCh
    End Structure
    Public R As Resdata
  End Structure

  ''' <summary>
  ''' Reply holding three text fields, PNO, SUM and VER, kept as strings.
  ''' </summary>
  Public Structure ResponsePSV
    Structure PSV
      Public PNO As String
      Public SUM As String
      Public VER As String
    End Structure
    Public R As PSV
  End Structure

  ''' <summary>
  ''' Lower and upper Range_DispData pair; ResponseB9 has the same shape, and ResponseS4 has it
  ''' under Limit-prefixed names.
  ''' </summary>
  Public Structure ResponseA4
    Structure Resdata
      Public Lower As Range_DispData
      Public Upper As Range_DispData
    End Structure
    Public R As Resdata
  End Structure

  Public Structure ResponseS4
    Structure Resdata
      Public LimitLower As Range_DispData
      Public LimitUpper As Range_DispData
    End Structure
    Public R As Resdata
  End Structure

  ''' <summary>
  ''' Five Range_DispData values, one for each threshold kind (Warning, Alarm, AlarmH, Stel, Twa).
  ''' </summary>
  Public Structure ResponseA7
    Structure Resdata
      Public Warning As Range_DispData
      Public Alarm As Range_DispData
      Public AlarmH As Range_DispData
      Public Stel As Range_DispData
      Public Twa As Range_DispData
    End Structure
    Public R As Resdata
  End Structure

  Public Structure ResponseSA
    Public R As Range_DispData
  End Structure

  Public Structure ResponseB9
    Structure Resdata
      Public Lower As Range_DispData
      Public Upper As Range_DispData
    End Structure
    Public R As Resdata
  End Structure

  ''' <summary>
  ''' Per-channel Range_DispData array plus a CP string. As with ResponseGJ, Ch must be dimensioned
  ''' before use.
  ''' </summary>
  Public Structure ResponseDN
    Structure Resdata
      Public Ch() As Range_DispData
      Public CP As String
    End Structure
    Public R As Resdata
  End Structure

  ''' <summary>
  ''' Lower and upper values held as ByteCh rather than Range_DispData.
  ''' </summary>
  Public Structure ResponseLY
    Structure Resdata
      Public Lower As ByteCh
      Public Upper As ByteCh
    End Structure
    Public R As Resdata
  End Structure

  Public Structure ResponseM9
    Structure Res
      Public NC_TE As Byte
      Public SH_SM1 As Byte
      Public SH_SM2 As Byte
    End Structure
    Public R As Res
  End Structure

  ''' <summary>
  ''' Gas list reply whose numeric fields are unsigned integers, with unit, digit and point held as
  ''' byte codes. By contrast, ResponseGJ holds Single values and unit text.
  ''' </summary>
  Public Structure ResponseL9
    Structure Resp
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
    ''' <summary>
    ''' List stays Nothing until dimensioned, so its length is set by whoever fills the reply.
    ''' </summary>
    Structure Resp0
      Public List() As Resp
    End Structure
    Public R As Resp0
  End Structure

#End Region

#Region "測定ガステーブル Get"
  ''' <summary>
  ''' Searches row GasIndex of LIData for the first column whose Name, FullScale and Unit all equal
  ''' the current gas from AllGasData. It returns that column index, or 0 when nothing matches, so a
  ''' caller cannot tell "no match" from a match in column 0.
  ''' </summary>
  Public ReadOnly Property GetTableNo(ByVal GasIndex As Integer) As Integer
    Get
      Dim flgFind As Boolean = False
      Dim FindNo As Integer = 0
      ' Select Case True with only Case Else always runs the body, so the search below executes on
      ' every call.
      Select Case True
        Case Else
          Dim i As Integer = 0, MaxNo As Integer = UBound(LIData, 2)
          ' Columns 0 through UBound are compared, so every column of the row is examined.
          For count As Integer = 0 To MaxNo
            ' All three keys must match. A gas whose name and unit match but whose full scale
            ' differs, for example 100 against 50, is skipped, and the search moves to the next
            ' column.
            If AllGasData.Read.GasName(GasIndex) = LIData(GasIndex, count).Name Then
              If AllGasData.Read.FullScale(GasIndex) = LIData(GasIndex, count).FullScale Then
                If AllGasData.Read.Unit(GasIndex) = LIData(GasIndex, count).Unit Then
                  FindNo = count
                  flgFind = True
                  Exit For
                End If
              End If
            End If
          Next
      End Select
      ' Exit For stops at the first hit, so duplicate rows with the same key always resolve to the
      ' lowest column index.
      Return FindNo
    End Get
  End Property
#End Region

#Region "O2アラームタイプの設定を行う"
  ''' <summary>
  ''' Like most overrides below, this body is empty, so calling it sends nothing and returns 0.
  ''' </summary>
  Public Overrides Function OxyAlarmTypeWrite(ByVal OxyAlarmType As Integer) As Integer
  End Function
#End Region

#Region "O2アラームタイプを読み取る"
  Public Overrides Function OxyAlarmTypeRead() As Integer
  End Function
#End Region

#Region "LCDコントラストの設定を行う"
  Public Overrides Function LCDContrastWrite(ByVal contrast As Integer) As Integer
  End Function
#End Region

#Region "LCDコントラストを読み取る"
  Public Overrides Function LCDContrastRead() As Integer
  End Function
#End Region

#Region "アラームポイント表示設定をする"
  Public Overrides Function AlarmPointDispWrite(ByVal dat As Integer) As Integer
  End Function
#End Region

#Region "アラームポイント表示設定を読み取る"
  Public Overrides Function AlarmPointDispRead() As Integer
  End Function
#End Region

#Region "可燃性ガスのパターンを設定する"
  Public Overrides Function FlammablePatternWrite(ByVal data1 As Integer, ByVal data2 As Integer) As Integer
  End Function
#End Region

#Region "可燃性ガスのパターンを読み取る"
  Public Overrides Function FlammablePatternRead() As Integer
  End Function
#End Region

  ''' <summary>
  ''' Returns 0 explicitly, which matches what the empty overrides return by default.
  ''' </summary>
  Public Overrides Function GasCalibrationCheck2() As Integer
    Return 0
  End Function

#Region "測定場所とユーザーNoを読み取る"
  Public Overrides Function Station_UserRead() As Integer
  End Function
#End Region

  '測定場所とユーザーNo指定を行う
  Public Overrides Function Station_UserWrite(ByVal Station As Integer, ByVal User As Integer) As Integer
  End Function


#Region "ガスの組み合わせを読み取る"
  Public Overrides Function GasCombinationRead() As Integer
  End Function
#End Region

  '測定するガスの組み合わせの設定を行う
  Public Overrides Function GasCombinationWrite(ByVal lst() As Integer) As Integer
  End Function

#Region "ガスフルスケールを読み取る"
  Public Overrides Function GasFullScaleRead() As Integer
  End Function
#End Region

  '測定ガスのフルスケールの設定を行う
  Public Overrides Function GasFullScaleWrite(ByVal sensorValue() As Single) As Integer
  End Function

#Region "ガス表示桁数を読み取る"
  Public Overrides Function GasDigitRead() As Integer
  End Function
#End Region

  'ガスの表示桁数を設定する
  Public Overrides Function GasDigitWrite(ByVal sensorValue() As Single) As Integer
  End Function

#Region "ガス単位を読み取る"
  Public Overrides Function GasUnitRead() As Integer
  End Function
#End Region

  'ガスの単位の設定を行う
  Public Overrides Function GasUnitWrite(ByVal sensorValue() As Integer) As Integer
  End Function

#Region "RATIO単位を読み取る"
  Public Overrides Function ConversionOnOffRead() As Integer
  End Function
#End Region

#Region "RATIO単位を設定する"
  Public Overrides Function ConversionOnOffWrite(ByVal isOn As Integer) As Integer
  End Function
#End Region

#Region "パスワード保護の有無を読み取る"
  Public Overrides Function PasswordOnOffRead() As Integer
  End Function
#End Region

#Region "パスワード保護の有無を設定する"
  Public Overrides Function PasswordOnOffWrite(ByVal isOn As Integer) As Integer
  End Function
#End Region

#Region "パスワードを読込む"
  Public Overrides Function PasswordRead() As Integer
  End Function
#End Region

#Region "パスワードを設定する"
  Public Overrides Function PasswordWrite(ByVal dat As String) As Integer
  End Function
#End Region

#Region "自動レンジ切替えの設定を読取る"
  Public Overrides Function IRAutoRangeRead() As Integer
  End Function
#End Region

#Region "自動レンジ切替えの設定を書込む"
  Public Overrides Function IRAutoRangeWrite(ByVal dat As Integer, ByVal Subdat() As Integer) As Integer
  End Function
#End Region

#Region "ロングネームを読み込む"
  Public Overrides Function LongNameRead(ByVal typ As Integer) As Integer
  End Function
#End Region

#Region "ロングネームを書き込む"
  Public Overrides Function LongNameWrite(ByVal typ As Integer, ByVal dat As String) As Integer
  End Function
#End Region

#Region "重みつけ計算：Aタイプを読み込む"
  Public Overrides Function UserConvRead(ByVal No As Integer) As Integer
  End Function
#End Region

#Region "重みつけ計算：Aタイプを書き込む"
  Public Overrides Function UserConvWrite(ByVal No As Integer, ByVal lname As String, ByVal sname As String, ByVal factor As Single) As Integer
  End Function
#End Region

  'ガスの比率の設定を行う
  Public Overrides Function GasRatioWrite(ByVal sensorValue() As Integer) As Integer
  End Function

#Region "ガス比率を読み取る"
  Public Overrides Function GasRatioRead() As Integer
  End Function
#End Region

#Region "重みつけ計算数を読込む"
  Public Overrides Function ConvCntRead() As Integer
  End Function
#End Region

#Region "重みつけ計算数を設定する"
  Public Overrides Function ConvCntWrite(ByVal cnt As Integer) As Integer
  End Function
#End Region

#Region "重みつけ計算：既定：を読込む"
  Public Overrides Function PreDefConvRead(ByVal No As Integer) As Integer
  End Function
#End Region

#Region "重みつけ計算：既定：を書き込む"
  Public Overrides Function PreDefConvWrite(ByVal No As Integer, ByVal lname As String, ByVal sname As String, ByVal factor As Single) As Integer
  End Function
#End Region

  'ガスの短縮登録の設定を行う
  Public Overrides Function GasNameWrite(ByVal sensorValue() As String) As Integer
  End Function

#Region "ガス登録名を読み取る"
  Public Overrides Function GasNameRead() As Integer
  End Function
#End Region

  '測定するガスのセンサー種類の設定を行う
  Public Overrides Function GasSensorTypeWrite(ByVal sensorValue() As Integer) As Integer

  End Function

#Region "ガスセンサー種別を読み込む"
  Public Overrides Function GasSensorTypeRead() As Integer
  End Function
#End Region

#Region "小数点を読み込む"
  Public Overrides Function GasPointRead() As Integer
  End Function
#End Region

#Region "小数点を書き込む"
  Public Overrides Function GasPointWrite(ByVal sensorValue() As Integer) As Integer
  End Function
#End Region

#Region "バッテリーの電圧を読み込む"
  Public Overrides Function BatteryRead() As Integer
  End Function
#End Region

#Region "CAT　MEの構成値Eを設定する"
  Public Overrides Function CatMeEVWrite(ByVal CATData As Integer, ByVal MEData As Integer) As Integer
  End Function
#End Region

#Region "CAT　MEの構成値Eを読み込む"
  Public Overrides Function CatMeEVRead() As Integer
  End Function
#End Region

  ''' <summary>
  ''' ThermistorAlarmRead and ThermistorAlarmWrite are declared without Overrides, so they are
  ''' members of GX6100 itself and are reached only through a GX6100-typed reference.
  ''' </summary>
  Public Function ThermistorAlarmRead() As Integer
  End Function
  Public Function ThermistorAlarmWrite(ByVal sensorValue() As Single) As Integer
  End Function

  Public Overrides Function CATAlarmWrite(ByVal sensorValue() As Single) As Integer
  End Function

#Region "CATセンサー・MEセンサーのフルスケールを読み込む"
  Public Overrides Function CATAlarmRead() As Integer
  End Function
#End Region

#Region "A/D値を読み込む"
  Public Overrides Function SubADValueRead() As Integer
  End Function
#End Region

#Region "CAT　H2Dの構成値Eを書く"
  Public Overrides Function CatMeH2DAWrite(ByVal CATData As Integer, ByVal MEData As Integer, ByVal H2Data As Integer) As Integer
  End Function
#End Region

#Region "CAT　H2Dの構成値Eを読込む"
  Public Overrides Function CatMeH2DARead() As Integer
  End Function
#End Region

#Region "CAT,MEの構成値Dゼロ読込み"
  Public Overrides Function CatMeZeroDARead() As Integer
  End Function
#End Region

#Region "ME:ゼロ・スパン値を読込む"
  Public Overrides Function MEZeroSpanRead() As Integer
  End Function
#End Region

#Region "工場設定値の保存指令を書く"
  Public Overrides Function FactorySaveSetWrite() As Integer
  End Function
#End Region

#Region "工場設定値の復帰指令を書く"
  Public Overrides Function FactoryRestoreWrite() As Integer
  End Function
#End Region

#Region "PIDの情報を読込む（下側）"
  Public Overrides Function PIDLowRead(ByVal No As Integer) As Integer
  End Function
#End Region


#Region "PIDの情報を設定する（下側）"
  Public Overrides Function PIDLowWrite(ByVal No As Integer, _
                                        ByVal Digit As Single, ByVal Point As Integer, ByVal Unit As Integer, _
                                        ByVal FullScale As Single, _
                                        ByVal Warn As Single, ByVal Alarm As Single, _
                                        ByVal Stel As Single, ByVal Twa As Single, _
                                        ByVal AutoCal As Single, ByVal Factor As Single) As Integer

  End Function
#End Region

#Region "PIDの情報を読込む（上側）"
  Public Overrides Function PIDHighRead(ByVal No As Integer) As Integer
  End Function
#End Region

#Region "PIDの情報を設定する（上側）"
  Public Overrides Function PIDHighWrite(ByVal No As Integer, _
                                         ByVal Digit As Single, ByVal Point As Integer, ByVal Unit As Integer, _
                                         ByVal FullScale As Single, _
                                         ByVal Warn As Single, ByVal Alarm As Single, _
                                         ByVal Stel As Single, ByVal Twa As Single, _
                                         ByVal AutoCal As Single, ByVal Factor As Single) As Integer

  End Function
#End Region

#Region "MEセンサーの表示・定期検査日"
  Public Overrides Function MEDispAliveDispRead() As Integer

  End Function
#End Region

#Region "MEセンサーの表示・定期検査日設定"
  Public Overrides Function MEDispAliveDispWrite(ByVal MEDisp As Integer, ByVal AliveDisp As Integer) As Integer

  End Function
#End Region

#Region "残り測定日数の表示"
  Public Overrides Function LogaRemainDispRead() As Integer
  End Function
#End Region

#Region "残り測定日数の表示設定"
  Public Overrides Function LogaRemainDispWrite(ByVal dat As Integer) As Integer
  End Function
#End Region

#Region "ロガーポインタ読込み"
  Public Overrides Function LoggerPointerRead() As Integer
  End Function
#End Region

  '2002/5/15 OSS対応
#Region "OSSボードを換装する"
  Public Overrides Function SubBoardWrite() As Integer
  End Function
#End Region

#Region "Conv情報の読込み(個別)"
  Public Overrides Function ConvInfoRead(ByVal No As Integer) As Integer
  End Function
#End Region

#Region "Conv情報の設定(個別)"
  Public Overrides Function ConvInfoWrite(ByVal No As Integer, ByVal Warn As Single, ByVal Alarm As Single, _
                                          ByVal Ratio As Single, ByVal type As Integer) As Integer
  End Function
#End Region

#Region "その他施設情報の表示・eaの設定を行う"
  Public Overrides Function OtherEVRead() As Integer
  End Function
#End Region

#Region "その他施設情報の表示・eaの設定を行う"
  Public Overrides Function OtherEVWrite(ByVal dat As Integer) As Integer
  End Function
#End Region

#Region "ロゴ表示ON/OFFの読込み"
  Public Overrides Function LogoDispRead() As Integer

  End Function
#End Region

#Region "ロゴ表示ON/OFFの設定"
  Public Overrides Function LogoDispWrite(ByVal dat As Integer) As Integer

  End Function
#End Region

#Region "ガス名表示ON/OFFの読込み"
  Public Overrides Function GasNameDispRead() As Integer
  End Function
#End Region

#Region "ガス名表示ON/OFFの設定"
  Public Overrides Function GasNameDispWrite(ByVal dat As Integer) As Integer
  End Function
#End Region

#Region "日時表示ON/OFFの読込み"
  Public Overrides Function DateTimeDispRead() As Integer
  End Function
#End Region

#Region "日時表示ON/OFFの設定"
  Public Overrides Function DateTimeDispWrite(ByVal dat As Integer) As Integer
  End Function
#End Region

#Region "ユーザーロゴの読込み"
  Public Overrides Function UserLogoRead() As Integer
  End Function
#End Region

#Region "ユーザーロゴの設定"
  Public Overrides Function UserLogoWrite(ByVal dat As String) As Integer

  End Function
#End Region

#Region "ファンクション"
  Public Overrides Function BumpFuncRead() As Integer
  End Function

  ''' <summary>
  ''' Unlike BumpFuncRead above, BumpFuncWrite is not an override, so a BaseDevice reference does
  ''' not dispatch to it.
  ''' </summary>
  Public Function BumpFuncWrite(ByVal dat As Integer) As Integer
  End Function
#End Region

#Region "cat Etc.On Off"
  Public Overrides Function catOnOffRead() As Integer
  End Function

  Public Overrides Function catOnOffWrite(ByVal data1 As Integer) As Integer
  End Function
#End Region

#Region "その他の処理"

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

#End Region

#Region "PID名をセットする"
  Public Overrides Function PIDNameRead(ByVal No As Integer) As Integer
  End Function

  Public Overrides Function PIDNameWrite(ByVal No As Integer, ByVal lname As String, ByVal sname As String) As Integer
  End Function
#End Region

#Region "アラームレンジ選択　有無"
  Public Overrides Function AlrRangeOnOffRead() As Integer
  End Function

  Public Overrides Function AlrRangeOnOffWrite(ByVal Oxy As Integer, ByVal H2s As Integer, ByVal Co As Integer) As Integer
  End Function
#End Region

#Region "ppmレンジ範囲設定"
  Public Overrides Function ppmRangeRead() As Integer
  End Function

  Public Overrides Function ppmRangeWrite(ByVal isppm As Integer) As Integer
  End Function
#End Region

#Region "データログのクリア直前なのか"
  Public Overrides Function DataLogClearRead() As Integer
  End Function
  Public Overrides Function DataLogClearWrite(ByVal isOn As Integer) As Integer
  End Function
#End Region

#Region "シャドーゼロ・ドライジャッジ回数"
  Public Overrides Function ShDryRead() As Integer
  End Function
  Public Overrides Function ShDryWrite(ByVal isDry As Integer) As Integer
  End Function
#End Region

#Region "バッテリー値の設定"
  Public Overrides Function BatteryWrite(ByVal dat As Integer) As Integer
  End Function
#End Region

#Region "First ALARM Set"
  Public Overrides Function FirstAlarmRead() As Integer
  End Function

  Public Overrides Function FirstAlarmWrite(ByVal sensorValue() As Single) As Integer

  End Function
#End Region
#Region "Second ALARM Set"
  Public Overrides Function SecondAlarmRead() As Integer
  End Function

  Public Overrides Function SecondAlarmWrite(ByVal sensorValue() As Single) As Integer

  End Function
#End Region

#Region "Third ALARM Set"
  ''' <summary>
  ''' Exposes the m_ThirdAlarm field read-only. The getter only returns the field and does not query
  ''' the device.
  ''' </summary>
  Public ReadOnly Property ThirdAlarm() As BaseCommunication.StructureCommandResponse2
    Get
      Return m_ThirdAlarm
    End Get
  End Property
#End Region
#Region "STEL Set"
  Public Overrides Function STELAlarmRead() As Integer
  End Function

  Public Overrides Function STELAlarmWrite(ByVal sensorValue() As Single) As Integer

  End Function
#End Region

#Region "TWA alarm"
  Public Overrides Function TWAAlarmRead() As Integer
  End Function

  Public Overrides Function TWAAlarmWrite(ByVal sensorValue() As Single) As Integer

  End Function
#End Region
#Region "Stationの値をcsv形式で生成する"
  ''' <summary>
  ''' Writes the first 128 station names as numbered lines "n&lt;sep&gt;name" followed by CRLF, with
  ''' n running from 1 to 128. With sep "," and a first entry ABC, the first line is "1,ABC".
  ''' StationID.Read.List must hold at least 128 entries.
  ''' </summary>
  Friend Function StationList2Csv(ByVal sep As String) As String
    Dim Ans As String = "", i As Integer
    For i = 0 To 127
      ' The number written is i + 1, so list index 0 appears as 1 and numbering in the text is
      ' one-based.
      Ans = Ans + (i + 1).ToString + sep + StationID.Read.List(i) + vbCrLf
    Next
    Return Ans
  End Function

  ''' <summary>
  ''' Reads text from StationList2Csv back into StationID.Read.List in order, one entry per
  ''' CRLF-terminated line, starting at index 0.
  ''' </summary>
  Private Sub Csv2StationList(ByVal sep As String, ByVal Sstr As String)
    Dim List() As String, Ptr As Integer, num As Integer = 0
    Do
      ' InStr is one-based and returns 0 when no CRLF remains. A final line without a trailing
      ' CRLF is therefore never read.
      Ptr = InStr(Sstr, vbCrLf)
      If Ptr = 0 Then Exit Sub
      ' Mid with length Ptr - 1 takes the text before the CR; for "1,ABC" followed by CRLF, Ptr is
      ' 6 and the line is "1,ABC".
      List = Mid(Sstr, 1, Ptr - 1).Split(sep)
      ' Only the second field is stored; the leading number is ignored, and the line's order alone
      ' decides the target index. A line with no separator yields a one-element array, and List(1)
      ' then throws.
      StationID.Read.List(num) = List(1)
      num += 1
      Sstr = Mid(Sstr, Ptr + 1)
    Loop
  End Sub
#End Region

#Region "Userの値をcsv形式で生成する"
  Friend Function UserList2Csv(ByVal sep As String) As String
    Dim Ans As String = "", i As Integer
    For i = 0 To 127
      Ans = Ans + (i + 1).ToString + sep + UserID.Read.List(i) + vbCrLf
    Next
    Return Ans
  End Function

  ''' <summary>
  ''' Reads user lines back into UserID.Read.List, taking the second field of each CRLF-terminated
  ''' line, starting at index 0.
  ''' </summary>
  Private Sub Csv2UserList(ByVal sep As String, ByVal Ustr As String)
    Dim List() As String, Ptr As Integer, num As Integer = 0
    Do
      Ptr = InStr(Ustr, vbCrLf)
      ' Exit Do here ends the Sub just as Exit Sub would, since nothing follows the loop.
      If Ptr = 0 Then Exit Do

      List = Mid(Ustr, 1, Ptr - 1).Split(sep)
      UserID.Read.List(num) = List(1)
      num += 1
      ' Stops once every slot of the list is filled, so lines beyond UserID.Read.List.Length are
      ' ignored instead of indexing past the end.
      If num = UserID.Read.List.Length Then Exit Do
      Ustr = Mid(Ustr, Ptr + 1)
    Loop
  End Sub
#End Region

#Region "ガステーブルをCSVへ展開"
  ''' <summary>
  ''' Writes LIData rows 0 to 4, columns 1 to 29, as 145 lines of 21 fields each: the column number
  ''' followed by the twenty LIType fields in declaration order. Column 0 of each row is not
  ''' written. LIData must reach at least index (4, 29).
  ''' </summary>
  Private Function GasTable2Csv(ByVal sep As String) As String
    Dim Ans As String = "", num As Integer, No As Integer
    For num = 0 To 4
      For No = 1 To 29
        ' The & operator converts each number to text with Visual Basic's default string
        ' conversion before appending it.
        Ans = Ans & No
        Ans = Ans & sep & LIData(num, No).Name3
        Ans = Ans & sep & LIData(num, No).Name
        Ans = Ans & sep & LIData(num, No).FullScale
        Ans = Ans & sep & LIData(num, No).Digit
        Ans = Ans & sep & LIData(num, No).Point
        Ans = Ans & sep & LIData(num, No).Unit
        Ans = Ans & sep & LIData(num, No).Warn
        Ans = Ans & sep & LIData(num, No).Alarm
        Ans = Ans & sep & LIData(num, No).AlarmH
        Ans = Ans & sep & LIData(num, No).Stel
        Ans = Ans & sep & LIData(num, No).Twa
        Ans = Ans & sep & LIData(num, No).AutoCal
        Ans = Ans & sep & LIData(num, No).AlarmLoLimit
        Ans = Ans & sep & LIData(num, No).AlarmHiLimit
        Ans = Ans & sep & LIData(num, No).StelLoLimit
        Ans = Ans & sep & LIData(num, No).StelHiLimit
        Ans = Ans & sep & LIData(num, No).TWALoLimit
        Ans = Ans & sep & LIData(num, No).TWAHiLimit
        Ans = Ans & sep & LIData(num, No).CalLoLimit
        Ans = Ans & sep & LIData(num, No).CalHiLimit
        ' Every line, including the last, ends with CRLF, the same terminator the Csv2 readers in
        ' this class split on.
        Ans = Ans & vbCrLf
      Next
    Next
    Return Ans
  End Function
#End Region

#Region "ガステーブルをCSVへ展開"
  ''' <summary>
  ''' Writes entries 1 to 29 of LP_IsobutaneNO as lines of the form "No&lt;sep&gt;value", each
  ''' ending in CRLF. Entry 0 is not written, and the array must reach index 29.
  ''' </summary>
  Private Function Isobutane2Csv(ByVal sep As String) As String
    Dim Ans As String = "", No As Integer
    For No = 1 To 29
      Ans = Ans & No
      ' The number written is the array index itself, not index + 1 as in the station and user
      ' lists, so line n holds LP_IsobutaneNO(n).
      Ans = Ans & sep & LP_IsobutaneNO(No)
      Ans = Ans & vbCrLf
    Next
    Return Ans
  End Function
#End Region

End Class
