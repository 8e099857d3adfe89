' Sends short read, write and check commands to the instrument and copies fixed-position fields of
' each reply into cached members and SDM-Mail records. The command methods set m_CommTimeOut from
' TimeOutA, then pass a two-letter command, an R, W or C parameter and its data to
' MakeCmdStrAndSendCmdStr with an ASCII EOT terminator, and get the reply back in datResult. A
' nonzero code from that call is returned as it is and the reply is not parsed. Otherwise fields
' are cut from index 10 onward and FINISH is returned. Exceptions, including a Substring past the
' end of a short reply, are logged and become CODE_ERROR_EXCEPTION.
Option Strict Off
Option Explicit On

Imports DockingE2.General
Imports System.Windows.Forms
Imports JRO

Partial Public Class EAGLE3
    Inherits BaseDevice


#Region "構造体定義"





#End Region

#Region "構造体（メンバー）定義"


    '2015.1.16 メンテナンスモードのN2キャリブレーション後の測定値（R100で）


    '2014.3.12 H/Cモード追加（4バイト）@

    '2016.2.12 見えないモード追加（1バイト）@

    '2019/03/06 H20用にパラメータ追加 From
    '2019/03/06 H20用にパラメータ追加 To

    '2019.09.06 E3-147 From
    '2019.09.06 E3-147 To

#End Region

#Region "プロパティー一覧"

#Region "Gas Calibration"

#Region "Gas Calibration Check"
    ''' <summary>
    ''' ガスキャリブレーション結果チェック
    ''' [call] CalibrationResult (mdlCalibrationStation)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GasCalibrationCheck() As Integer
        Try
            Dim strRecCalRes As String

            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA

            Dim rtnCode As Integer
            Dim CMDs2 As String = "S2"
            Dim PMs2 As String = "C"
            Dim DatMs2 As String = ""
            Dim datResult As String = ""

            ' S2 with parameter C asks for the per-sensor calibration outcome; a nonzero code
            ' returns before the loop, so every sensor result and mail entry keeps its earlier
            ' value.
            rtnCode = MakeCmdStrAndSendCmdStr(CMDs2, PMs2, DatMs2, Chr(&H4), datResult, 10, "02")
            If rtnCode Then
                Return rtnCode
            End If

            '検知部要求ごとに成否判断
            Dim i As Integer
            ' The status character at index 10 plus the sensor index decides each sensor. '1'
            ' marks it OK and sets its calibration mail PassFail to No. '0' marks it NG and sets
            ' PassFail to Yes only when that mail entry is flagged. Any other character leaves
            ' both unchanged. Example with three sensors and "10x" at indexes 10 to 12: sensor 0
            ' is OK, sensor 1 is NG, and sensor 2 is untouched.
            For i = 1 To SensorCmdCount
                If datResult.Substring(10 + (i - 1), 1) = "1" Then
                    m_GasCalibration.Write.SensorIsOK(i - 1) = DoResult.DataResult.OK
                    m_SDMMailCal(i - 1).PassFail = enumYorN.No

                ElseIf datResult.Substring(10 + (i - 1), 1) = "0" Then
                    m_GasCalibration.Write.SensorIsOK(i - 1) = DoResult.DataResult.NG
                    If m_SDMMailCal(i - 1).Yes Then
                        m_SDMMailCal(i - 1).PassFail = enumYorN.Yes
                    End If
                End If
            Next

            Return FINISH

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            Return CODE_ERROR_EXCEPTION
        End Try

L_EXIT:

    End Function
#End Region

#Region "Gas Calibration Read"
    ''' <summary>
    ''' ガスキャリブレーション結果読み込み
    ''' [call] CalibrationRead (mdlCalibrationStation)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GasCalibrationRead() As Integer
        '----LWC専用-----
        Try
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA

            Dim rtnCode As Integer
            Dim CMDs2 As String = "S2"
            Dim PMs2 As String = "R"
            Dim DatMs2 As String = ""
            Dim datResult As String = ""

            ' S2 with parameter R is sent only for its return code; the reply is not parsed, so no
            ' member changes here.
            rtnCode = MakeCmdStrAndSendCmdStr(CMDs2, PMs2, DatMs2, Chr(&H4), datResult, 10, "02")
            If rtnCode Then
                Return rtnCode
            End If

            Return FINISH


        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            Return CODE_ERROR_EXCEPTION
        End Try

L_EXIT:

    End Function
#End Region
#End Region

#Region "N2キャリブレーション"
    '2015.1.16 メンテナンスモードのN2キャリブレーション後の測定値（R100で）
    Public Property N2CalResult() As String
        Get
            ' Holds the seven characters cut from the SN check reply by ExecN2CalCheck, or
            ' whatever a caller assigned; a new check does not clear it first.
            Return m_N2CalResult
        End Get
        Set(ByVal Value As String)
            m_N2CalResult = Value
        End Set
    End Property
    Public Function ExecN2Cal(ByVal dat As String) As Integer
        Try

            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA

            Dim rtnCode As Integer

            Dim CMDs2 As String = "SN"
            Dim PMs2 As String = "W"
            Dim DatMs2 As String = dat

            Dim datResult As String = ""

            ' dat is sent as given as the SN write payload; the reply only supplies the return
            ' code.
            rtnCode = MakeCmdStrAndSendCmdStr(CMDs2, PMs2, DatMs2, Chr(&H4), datResult, 10, "02")
            If rtnCode Then
                Return rtnCode
            End If
            Return FINISH


        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            Return CODE_ERROR_EXCEPTION
        End Try

L_EXIT:

    End Function


    Public Function ExecN2CalCheck() As Integer

        Try

            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA

            Dim rtnCode As Integer

            Dim CMDs2 As String = "SN"
            Dim PMs2 As String = "C"
            Dim DatMs2 As String = ""

            Dim datResult As String = ""

            rtnCode = MakeCmdStrAndSendCmdStr(CMDs2, PMs2, DatMs2, Chr(&H4), datResult, 10, "02")
            If rtnCode Then
                Return rtnCode
            End If
            ' The seven characters from index 10 are kept as text; a failed send returns before
            ' this, so the previous value stays.
            m_N2CalResult = datResult.Substring(10, 7)

            Return FINISH

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            Return CODE_ERROR_EXCEPTION
        End Try

L_EXIT:
    End Function

#End Region

#Region "HCモード"

    Public ReadOnly Property HCmode As StructureCommandResponse4
        Get
            ' Holds the LK mode character from the most recent successful read or write reply.
            Return m_HCmode
        End Get
    End Property

    Public Function HCmodeRead() As Integer

        Try

            ' Cleared before sending, so a failed send leaves 0 rather than an earlier reading.
            m_HCmode.Read = 0
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA

            Dim rtnCode As Integer

            Dim CMDs2 As String = "LK"
            Dim PMs2 As String = "R"
            Dim DatMs2 As String = ""
            Dim datResult As String = ""

            rtnCode = MakeCmdStrAndSendCmdStr(CMDs2, PMs2, DatMs2, Chr(&H4), datResult, 10, "02")
            If rtnCode Then
                Return rtnCode
            End If

            m_HCmode.Read = datResult.Substring(10, 1)

            Return FINISH

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            Return CODE_ERROR_EXCEPTION
        End Try

L_EXIT:
    End Function

    Public Function HCmodeWrite(ByVal dat As Integer) As Integer

        Try

            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA

            Dim rtnCode As Integer

            Dim CMDs2 As String = "LK"
            Dim PMs2 As String = "W"
            ' With Option Strict Off the integer becomes its decimal text, so 1 is sent as "1".
            ' Unlike the interval, stealth and OG writes, the reply is not compared with the sent
            ' value and there is no retry.
            Dim DatMs2 As String = dat
            Dim datResult As String = ""

            rtnCode = MakeCmdStrAndSendCmdStr(CMDs2, PMs2, DatMs2, Chr(&H4), datResult, 10, "02")
            If rtnCode Then
                Return rtnCode
            End If

            ' The first reply character after index 10 is taken as the mode the instrument now
            ' holds.
            m_HCmode.Read = datResult.Substring(10, 1)

            Return FINISH

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            Return CODE_ERROR_EXCEPTION
        End Try

L_EXIT:
    End Function

#End Region

#Region "バンプ"
    Public Overrides Function BumpExec() As Integer

    End Function

    Public Overloads Function BumpExec(ByVal sensorValue() As Single) As Integer

        Try
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA


            'バンプ実行(非同期)指令
            Dim rtnCode As Integer
            Dim CMDs As String = "D2"
            Dim PMs As String = "W"
            ' Header payload: the cradle serial number padded right to 20 characters, a comma,
            ' then BumpTestThreshold rounded by CInt (half to even, so 2.5 gives 2) and padded
            ' left to width 2. Example: serial "AB12" and threshold 5.0 give "AB12" plus 16
            ' spaces, then ",", then " 5".
            Dim DatMd As String = Cradle.SerialNumber.Read.PadRight(20) + "," + CStr(CInt(mdlCalibrationStation.g_Setting.BumpTestThreshold)).PadLeft(2, " "c)
            Dim Cnt As Integer
            Dim CntStr As String = ""
            Dim datResult As String = ""
            Dim dat As String = ""
            Dim dat2 As String = ""


            '2015.5.22 データエラー対応 From
            For Cnt = 0 To SensorCmdCount - 1

                ' CntStr is empty for the first sensor and a comma afterwards, so the values join
                ' as v0,v1,... in sensor order. A value of -1.0F is sent as eight asterisks in
                ' place of a formatted reading.
                If sensorValue(Cnt) = -1.0F Then

                    dat2 += CntStr + "*".PadRight(8, "*"c)
                Else
                    'EAGLE3へ送る時点でのフォーマットに変換する
                    dat = g_ClsOther.GasValueAtFormatSendPoint(True, sensorValue(Cnt), m_Point.Read.Point(Cnt), 8)
                    dat2 += CntStr + dat

                    If dat = "*****" Then
                    Else
                        ' Only a sensor whose formatted value is not five asterisks gets its bump
                        ' mail flag set. This loop sets flags but does not clear them, so flags
                        ' set earlier stay.
                        m_SDMMailBump(Cnt).Yes = True

                    End If

                End If
L_FROM_FIRST_INPUT_TO_LAST_CNT:
                ' After the loop CntStr is a comma when there is at least one sensor, so the sent
                ' data is header, comma, then the values; with zero sensors the header is sent
                ' alone.
                CntStr = ","
            Next

            '2015.5.22 End

            rtnCode = MakeCmdStrAndSendCmdStr(CMDs, PMs, DatMd + CntStr + dat2, Chr(&H4), datResult, 10, "02")
            ' The reply carries per-sensor results at fixed offsets; a nonzero code returns before
            ' any of them is read, leaving m_BumpResult as it was.
            If rtnCode Then              'バンプテスト実行(非同期）
                Return rtnCode
            End If

            ' Judge characters sit one per sensor from index 10. The raw character is stored and,
            ' for flagged sensors, copied into the mail PassFail by implicit conversion.
            For CntLoop = 1 To SensorCmdCount
                '検知対象の検知部によるバンプ実行結果取得
                m_BumpResult.Read.judge(CntLoop - 1) = datResult.Substring(10 + (CntLoop - 1), 1)
                'SDM-Mail
                If m_SDMMailBump(CntLoop - 1).Yes Then
                    m_SDMMailBump(CntLoop - 1).PassFail = m_BumpResult.Read.judge(CntLoop - 1)
                End If
            Next

            ' Each sensor uses an 18-character stride from index 15. The after-bump value is the 8
            ' characters at 15+18k and the before-bump value is the 8 characters at 24+18k.
            ' Example: sensor 1 reads its after value from 33 to 40 and its before value from 42
            ' to 49. A field equal to enumGasEventNODATAStr is stored as -10253 instead of being
            ' parsed by CSngComma.
            For CntLoop = 1 To SensorCmdCount

                'バンプ実行結果（バンプ後実際に流したガス濃度）を取得
                dat = datResult.Substring(15 + ((CntLoop - 1) * 18), 8)

                If dat = enumGasEventNODATAStr Then
                    m_BumpResult.Read.result(CntLoop - 1) = -10253
                Else
                    m_BumpResult.Read.result(CntLoop - 1) = CSngComma(datResult.Substring(15 + ((CntLoop - 1) * 18), 8))
                End If


                ' Mail copies are made only for sensors flagged while the request was built.
                If m_SDMMailBump(CntLoop - 1).Yes Then
                    m_SDMMailBump(CntLoop - 1).After_TestResult = m_BumpResult.Read.result(CntLoop - 1)
                End If

                'バンプ実行前のガス濃度取得
                dat = datResult.Substring(24 + ((CntLoop - 1) * 18), 8)

                If dat = enumGasEventNODATAStr Then
                    m_BumpResult.Read.test(CntLoop - 1) = -10253
                Else
                    m_BumpResult.Read.test(CntLoop - 1) = CSngComma(datResult.Substring(24 + ((CntLoop - 1) * 18), 8))
                End If

                If m_SDMMailBump(CntLoop - 1).Yes Then
                    m_SDMMailBump(CntLoop - 1).Before_TestGas = m_BumpResult.Read.test(CntLoop - 1)
                End If
            Next

            ' A single 12-character yyMMddHHmmss stamp at index 87 is converted once per sensor,
            ' so every sensor gets the same execution time.
            For CntLoop = 1 To SensorCmdCount
                m_BumpResult.Read.execDate(CntLoop - 1) = yyMMddHHmmss2DateTime(datResult.Substring(87, 12))
                'SDM-Mail
                If m_SDMMailBump(CntLoop - 1).Yes Then
                    m_SDMMailBump(CntLoop - 1).ResultTime = m_BumpResult.Read.execDate(CntLoop - 1)
                End If
            Next

            Return FINISH
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            Return CODE_ERROR_EXCEPTION
        End Try

L_EXIT:

    End Function

    '2010.03.05 バンプ結果取得追加
    Public Function FastBumpRecord(ByRef recDateTime As DateTime) As Integer

        Try
            ' Sends the latest history entry for each sensor (column 0 of GasDataHist) as a D3
            ' write, and takes the instrument's record time from the reply.
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA

            'バンプ実行(非同期)指令
            Dim rtnCode As Integer
            Dim CMDs As String = "D3"
            Dim PMs As String = "W"
            Dim DatMd As String = Cradle.SerialNumber.Read.PadRight(20)
            Dim CntStr As String = ""
            Dim datResult As String = ""
            Dim dat As String = ""
            Dim dat2 As String = ""

            ' Each sensor adds three fields: before, after and judge. CntStr turns into a comma
            ' right after the first field, so two sensors give b0,a0,j0,b1,a1,j1. A history value
            ' of -101.0F is sent as eight asterisks.
            For CntLoop = 0 To SensorCmdCount - 1
                If GasDataHist(CntLoop, 0).Before = -101.0F Then
                    dat2 += CntStr + "*".PadRight(8, "*"c)
                Else
                    'EAGLE3へ送る時点でのフォーマットに変換する
                    dat = g_ClsOther.GasValueAtFormatSendPoint(True, GasDataHist(CntLoop, 0).Before, m_Point.Read.Point(CntLoop), 8)
                    'バンプ解析用に（3-lパックリストバンプ）保存するため
                    m_SDMMailBump(CntLoop).Yes = True
                    ' Only a present before-value flags the sensor here. A sensor with a missing
                    ' before-value is not flagged by this method, and gets PassFail and ResultTime
                    ' only if an earlier flag exists.
                    m_SDMMailBump(CntLoop).Before_TestGas = GasDataHist(CntLoop, 0).Before
                    dat2 += CntStr + dat
                End If
                CntStr = ","

                If GasDataHist(CntLoop, 0).After = -101.0F Then
                    dat2 += CntStr + "*".PadRight(8, "*"c)
                Else
                    'EAGLE3へ送る時点でのフォーマットに変換する
                    dat = g_ClsOther.GasValueAtFormatSendPoint(True, GasDataHist(CntLoop, 0).After, m_Point.Read.Point(CntLoop), 8)
                    'バンプ解析用に（3-lパックリストバンプ）保存するため
                    m_SDMMailBump(CntLoop).After_TestResult = GasDataHist(CntLoop, 0).After
                    ' The after-value is copied into the mail record even when the sensor is
                    ' unflagged.
                    dat2 += CntStr + dat
                End If
                ' IIf yields "1" only when BumpJudge is exactly 1; any other value, such as 0 or
                ' 2, is sent as "0".
                dat2 += CntStr + CStr(IIf(GasDataHist(CntLoop, 0).BumpJudge = 1, 1, 0))
                'バンプ解析用にバンプ合否保存
                If m_SDMMailBump(CntLoop).Yes Then
                    If GasDataHist(CntLoop, 0).BumpJudge = 1 Then
                        m_SDMMailBump(CntLoop).PassFail = enumBumpJudge.Passed
                    Else
                        m_SDMMailBump(CntLoop).PassFail = enumBumpJudge.Fail

                    End If
                End If

            Next
            '2012.06.14 検知部20台対応 To

            rtnCode = MakeCmdStrAndSendCmdStr(CMDs, PMs, DatMd + CntStr + dat2, Chr(&H4), datResult, 10, "02")
            If rtnCode Then              'バンプテスト実行(非同期）
                Return rtnCode
            End If

            ' The record time is the 12 characters at index 10 in yyMMddHHmmss form, and it
            ' reaches the caller through the ByRef recDateTime.
            recDateTime = yyMMddHHmmss2DateTime(datResult.Substring(10, 12))
            '2011.01.20 内部の記録時刻取得 FROM

            'SDM-Mail
            For CntLoop = 0 To SensorCmdCount - 1
                If m_SDMMailBump(CntLoop).Yes Then
                    m_SDMMailBump(CntLoop).ResultTime = recDateTime
                End If
            Next

            ' The same time becomes the Bump_Now entry of mDates, and LunchBreak is set to 1; both
            ' happen only after a successful send and parse.
            mDates(DateIndex.Bump_Now) = recDateTime

            GasBase.LunchBreak = 1
            Return FINISH
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            Return CODE_ERROR_EXCEPTION
        End Try

L_EXIT:
    End Function


#End Region

#Region "計測値リセット設定"

#End Region

#Region "精度"


#End Region

#Region "ガス検知ログインターバル設定"

#Region "ログインターバル(analog・gas deduction) (Read)"

    Public Overrides Function IntervalTrendCycleRead() As Integer
        Try
            'ローカル変数
            Dim CMDs As String = "XP"
            Dim PMs As String = "R"

            '受信データ用変数宣言
            Dim dat As String = ""
            Dim datResult As String = ""
            Dim CmdResult As Integer


            'ログインターバル設定のリセット
            m_IntervalTrendCycle.Read = 0

            ' Read was reset just above, so a failed XP read leaves 0. On success it holds the
            ' three characters at index 10, converted implicitly under Option Strict Off.
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA

            ' EAGLE３
            CmdResult = MakeCmdStrAndSendCmdStr(CMDs, PMs, dat, Chr(&H4), datResult, 10, "02")

            If CmdResult Then
                Return CmdResult
            End If

            'ログインターバルの戻り値 
            m_IntervalTrendCycle.Read = datResult.Substring(10, 3)
            Return FINISH
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            Return CODE_ERROR_EXCEPTION
        End Try

L_EXIT:
    End Function
#End Region

#Region "ログインターバル(analog・gas deduction) (Write)"

    Public Overrides Function IntervalTrendCycleWrite(ByVal intervalTrendCycle As Integer) As Integer

        '戻り値０（正常終了）、戻り値１（最大試行回数（５回）満了異常終了）、戻り値３（エラー発生のため異常終了）

        Try


            'ログインターバル設定のリセット
            m_IntervalTrendCycle.Read = 0

            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA

            'ローカル変数
            Dim rtnCode As Integer
            Dim CMDs As String = "XP"
            Dim PMs As String = "W"

            '送信データ用変数宣言
            Dim dat As String = CStr(intervalTrendCycle).PadLeft(3)
            ' The interval is sent as decimal text left-padded to three characters: 5 becomes "
            ' 5" and 60 becomes " 60".
            Dim datResult As String = ""
            Dim intretry As Integer = 1 ' 最大試行回数以内でEAGLE3へ連続送信する場合のカウンター（正常終了判断）

            ' The instrument must echo the sent text at index 10, and a mismatch resends the
            ' command. intretry starts at 1 and the limit is hit once it exceeds MaxRetry, so
            ' MaxRetry 3 allows four sends before CODE_ERROR_MAXRETRY. A nonzero send code leaves
            ' the loop at once.
            Do

                rtnCode = MakeCmdStrAndSendCmdStr(CMDs, PMs, dat, Chr(&H4), datResult, 10, "02")

                If rtnCode Then              'ログインターバル設定（SDMへ送信用）
                    Return rtnCode
                End If
                ' EAGLE３
                If dat <> datResult.Substring(10, dat.Length) Then
                    '連続コマンドが正常終了なら
                    If intretry > g_Setting.MaxRetry Then
                        Return CODE_ERROR_MAXRETRY
                    Else
                        intretry += 1
                    End If

                Else
                    Exit Do
                End If

            Loop

            ' Reached only on a matching echo, so the stored value equals the padded text that was
            ' sent.
            m_IntervalTrendCycle.Read = datResult.Substring(10, 3)
            Return FINISH
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            Return CODE_ERROR_EXCEPTION
        End Try

L_EXIT:
    End Function
#End Region

#End Region

#Region "Data Log Clear"
    Public Overrides Function DataLogClearExec() As Integer
        Try
            ' Complete is cleared first and set only when the reply character at index 10 equals
            ' ACK. FINISH is returned whether or not ACK arrived, so callers must read Complete to
            ' know the log was cleared.
            m_DataLogClear.Complete = False
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA
            Dim CMDs2 As String = "XC"
            Dim PMs2 As String = "W"
            Dim DatMs2 As String = ""

            Dim datResult As String = ""
            Dim rtnCode As Integer

            rtnCode = MakeCmdStrAndSendCmdStr(CMDs2, PMs2, DatMs2, Chr(&H4), datResult, 10, "02")
            If rtnCode Then
                Return rtnCode
            End If

            If datResult.Substring(10, 1) = ACK Then
                m_DataLogClear.Complete = True

            End If

            Return FINISH
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            Return CODE_ERROR_EXCEPTION
        End Try

L_EXIT:
    End Function
#End Region

#Region "ステルス"

    Public ReadOnly Property Stealth As Integer
        Get
            Return m_Stealth
        End Get
    End Property

    Public Function StealthRead() As Integer
        Try

            ' m_Stealth is zeroed before the B0 read, so a failed send leaves 0. The character at
            ' index 10 is converted to Integer implicitly, and a non-numeric character raises an
            ' exception that becomes CODE_ERROR_EXCEPTION.
            m_Stealth = 0
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA

            Dim rtnCode As Integer

            Dim CMDs2 As String = "B0"
            Dim PMs2 As String = "R"
            Dim DatMs2 As String = ""
            Dim datResult As String = ""

            rtnCode = MakeCmdStrAndSendCmdStr(CMDs2, PMs2, DatMs2, Chr(&H4), datResult, 10, "02")
            If rtnCode Then
                Return rtnCode
            End If

            m_Stealth = datResult.Substring(10, 1)

            Return FINISH

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            Return CODE_ERROR_EXCEPTION
        End Try

L_EXIT:
    End Function

    Public Function StealthWrite(ByVal typ As Integer, ByVal moter As Integer) As Integer

        Try
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA

            Dim rtnCode As Integer
            Dim CMDs As String = "B0"
            Dim PMs As String = "W"
            ' Type and motor values are joined as decimal text with a comma, so typ 1 and moter 0
            ' give "1,0". The echo must match that whole text, under the same retry rule as the
            ' interval write.
            Dim DatMs As String = typ & "," & moter
            Dim datResult As String = ""
            Dim intretry As Integer = 1 ' 最大試行回数以内でEAGLE3へ連続送信する場合のカウンター（正常終了判断）

            Do
                rtnCode = MakeCmdStrAndSendCmdStr(CMDs, PMs, DatMs, Chr(&H4), datResult, 10, "02")
                If rtnCode Then              'ステルスモード設定（SDMへ送信用）
                    Return rtnCode
                End If
                ' EAGLE３
                If DatMs <> datResult.Substring(10, DatMs.Length) Then
                    '連続コマンドが正常終了なら
                    If intretry > g_Setting.MaxRetry Then
                        Return CODE_ERROR_MAXRETRY
                    Else
                        intretry += 1
                    End If
                Else
                    Exit Do
                End If
            Loop

            ' Only the first echoed character is kept, which for a single-digit typ is the type.
            m_Stealth = datResult.Substring(10, 1)

            Return FINISH

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            Return CODE_ERROR_EXCEPTION
        End Try

L_EXIT:
    End Function

#End Region

#Region "ライフ時間(カウント) (Read)"

    '2019/03/06 H20用にパラメータ追加 From
    Public ReadOnly Property LifeTimeCheck As StructureCommandResponse4
        Get
            Return m_LifeTimeCheck
        End Get
    End Property

    Public Function LifeTimeCheckRead() As Integer
        Try
            '2012-07-25  SDM-MAIL From
            m_LifeTimeCheck.Read = 0


            ' Read was zeroed just above, so a failed PJ read leaves 0.
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA

            Dim rtnCode As Integer

            Dim CMDs2 As String = "PJ"
            Dim PMs2 As String = "R"
            Dim DatMs2 As String = ""
            Dim datResult As String = ""

            rtnCode = MakeCmdStrAndSendCmdStr(CMDs2, PMs2, DatMs2, Chr(&H4), datResult, 10, "02")
            If rtnCode Then
                Return rtnCode
            End If

            ' The reply character is read as one hexadecimal digit: "A" becomes 10 and "F" becomes
            ' 15. A non-hex character raises an exception that is handled below.
            m_LifeTimeCheck.Read = CInt("&H" & datResult.Substring(10, 1))

            Return FINISH

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            Return CODE_ERROR_EXCEPTION
        End Try

L_EXIT:

    End Function


    Public Function LifeTimeCheckWrite(ByVal dat As Integer) As Integer

        Try

            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA

            Dim rtnCode As Integer

            Dim CMDs2 As String = "PJ"
            Dim PMs2 As String = "W"
            'From 2011.01.19 TEST時間パラメーター化
            Dim DatMs2 As String = Hex$(dat)  'テスト時間SET(H20　h)
            'To 2011.01.19 TEST時間パラメーター化
            Dim datResult As String = ""

            ' Hex$ sends the value as uppercase hexadecimal without padding, so 10 goes as "A" and
            ' 32 as "20". There is no echo comparison or retry, and the first reply character is
            ' read back as hex.
            rtnCode = MakeCmdStrAndSendCmdStr(CMDs2, PMs2, DatMs2, Chr(&H4), datResult, 10, "02")
            If rtnCode Then
                Return rtnCode
            End If

            'SDM-MAIL
            m_LifeTimeCheck.Read = CInt("&H" & datResult.Substring(10, 1))

            Return FINISH

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            Return CODE_ERROR_EXCEPTION
        End Try

L_EXIT:

    End Function
    '2019/03/06 H20用にパラメータ追加 To
#End Region

#Region "運用日付"
    Public ReadOnly Property LifeTimeFlag As StructureCommandResponse9
        Get
            Return m_LifeTimeFlag
        End Get
    End Property

    Public Function LifeTimeFlagRead() As Integer
        Try
            '2012-07-25  SDM-MAIL From
            m_LifeTimeFlag.Read = Nothing

            ' Read is set to Nothing before the PK read, so a failed send leaves no stale text; on
            ' success it holds the seven characters from index 10.
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA

            Dim rtnCode As Integer

            Dim CMDs2 As String = "PK"
            Dim PMs2 As String = "R"
            Dim DatMs2 As String = ""
            Dim datResult As String = ""

            rtnCode = MakeCmdStrAndSendCmdStr(CMDs2, PMs2, DatMs2, Chr(&H4), datResult, 10, "02")
            If rtnCode Then
                Return rtnCode
            End If

            m_LifeTimeFlag.Read = datResult.Substring(10, 7)

            Return FINISH

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            Return CODE_ERROR_EXCEPTION
        End Try

L_EXIT:

    End Function

    ''' <summary>
    ''' This String overload of LifeTimeCheckWrite sends PK, not PJ, and refreshes LifeTimeFlag. The
    ''' compiler picks the overload from the argument type, so passing an Integer sends PJ instead.
    ''' </summary>
    Public Function LifeTimeCheckWrite(ByVal dat As String) As Integer

        Try
            'From 2011.06.17 運用日付GM通常の設定の１年前の日付を設定する
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA

            Dim rtnCode As Integer

            Dim CMDs2 As String = "PK"
            Dim PMs2 As String = "W"
            Dim DatMs2 As String = dat
            Dim datResult As String = ""

            rtnCode = MakeCmdStrAndSendCmdStr(CMDs2, PMs2, DatMs2, Chr(&H4), datResult, 10, "02")
            If rtnCode Then
                Return rtnCode
            End If

            'SDM-MAIL
            m_LifeTimeFlag.Read = datResult.Substring(10, 7)

            Return FINISH

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            Return CODE_ERROR_EXCEPTION
        End Try

L_EXIT:

    End Function
#End Region

#Region "OG Latency (CR2, CR, AS, CO2, O2)"
    '2019.09.06 E3-147 From

    Public Property cmdOG As ResponseByte
        Get
            ' The setter lets callers overwrite the cached OG value without talking to the
            ' instrument.
            Return m_OG
        End Get
        Set(ByVal Value As ResponseByte)
            m_OG = Value
        End Set
    End Property


    Public Function OGRead() As Integer
        Try

            ' R is zeroed before the read; the single character at index 10 is then assigned by
            ' implicit conversion.
            m_OG.R = 0
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA

            Dim rtnCode As Integer

            Dim CMDs2 As String = "OG"
            Dim PMs2 As String = "R"
            Dim DatMs2 As String = ""
            Dim datResult As String = ""

            rtnCode = MakeCmdStrAndSendCmdStr(CMDs2, PMs2, DatMs2, Chr(&H4), datResult, 10, "02")
            If rtnCode Then
                Return rtnCode
            End If
            m_OG.R = datResult.Substring(10, 1)         'E3-198 2020.10.19 R202020104 変更 [int1] -> [byte1]
            Return FINISH

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            Return CODE_ERROR_EXCEPTION
        End Try

L_EXIT:

    End Function

    Public Function OGWrite(ByVal tm As Byte) As Integer      'E3-198 2020.10.19 R202020104 byte1
        Try

            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA

            Dim rtnCode As Integer

            Dim CMDs2 As String = "OG"
            Dim PMs2 As String = "W"

            ' X2 formats the byte as two uppercase hex digits, so 5 becomes "05" and 200 becomes
            ' "C8"; the echo checked in the loop must match both digits.
            Dim DatMs2 As String = tm.ToString("X2")        'E3-198 2020.10.19 R202020104 変更 [tm.ToString] (Hex$->.ToString("X2")) 2桁16進数にする

            Dim datResult As String = ""

            Dim intRetry As Integer = 1
            ' Same echo-and-retry rule as the interval write: with MaxRetry 3, a fourth mismatched
            ' echo returns CODE_ERROR_MAXRETRY.
            Do
                rtnCode = MakeCmdStrAndSendCmdStr(CMDs2, PMs2, DatMs2, Chr(&H4), datResult, 10, "02")
                If rtnCode Then
                    Return rtnCode
                End If
                If DatMs2 <> datResult.Substring(10, DatMs2.Length) Then
                    '連続コマンドが正常終了なら
                    If intRetry > g_Setting.MaxRetry Then
                        Return CODE_ERROR_MAXRETRY
                    Else
                        intRetry += 1
                    End If
                Else
                    Exit Do
                End If
            Loop

            ' Only the first of the two echoed hex digits is stored.
            m_OG.R = datResult.Substring(10, 1)            'E3-198 2020.10.19 R202020104 変更 [int1] 16進数

            Return FINISH

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            Return CODE_ERROR_EXCEPTION
        End Try

L_EXIT:

    End Function

    '2019.09.06 E3-147 To

#End Region

#Region "漏洩確認"

    Public ReadOnly Property Leak As WBStructure
        Get
            Return m_WB
        End Get
    End Property

    Public Function LeakRead() As Integer
        Try

            ' Unlike the other reads, Mode is not reset first, so a failed WB read leaves the
            ' previous value in place.
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA

            Dim rtnCode As Integer

            Dim CMDs2 As String = "WB"
            Dim PMs2 As String = "R"
            Dim DatMs2 As String = ""
            Dim datResult As String = ""

            rtnCode = MakeCmdStrAndSendCmdStr(CMDs2, PMs2, DatMs2, Chr(&H4), datResult, 10, "02")
            If rtnCode Then
                Return rtnCode
            End If

            m_WB.Mode = datResult.Substring(10, 1)

            Return FINISH

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            Return CODE_ERROR_EXCEPTION
        End Try

L_EXIT:
    End Function
#End Region


#End Region


End Class
