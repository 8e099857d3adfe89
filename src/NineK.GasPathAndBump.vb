' Sends two-letter commands with an argument type (R to read, W to write, and C or D for other
' queries) to the device through MakeCmdStrAndSendCmdStr. Parsed response fields are cached in
' instance members that the properties here expose, covering the break switch, alternating gas
' routes, calibration groups, cylinder gas limits, confirmation beep, NCI settings and bump tests.
' A getter only reflects the device after the matching read or write has succeeded, so callers run
' that method first. Each sending method resets m_CommTimeOut to TimeOutA and passes nonzero send
' codes straight back. It returns -5 when echo retries run out, -9 on any exception and 0
' otherwise.
Imports DockingE2.General

Partial Public Class NineK
    Inherits BaseDevice


#Region "変数定義・プロパティ"


#End Region


#Region "メソッド"


#Region "5.17 ブレーク点路"

    ''' <summary>
    ''' Writes the break on/off value with command XL W and confirms it by echo: the request text
    ''' CStr(isOn) must reappear in the response starting at position 10, or the command is sent
    ''' again. Only the first echoed character is cached in m_LaunchBreakOnOff.Read, so a value of 1
    ''' is sent as "1" and reads back as 1.
    ''' </summary>
    Public Overrides Function LaunchBreakOnOffWrite(ByVal isOn As Integer) As Integer
        ''**********************************************
        ''機能      :設定-5.17 ブレーク点路
        ''            EspCal_械番の設定
        ''
        ''   引数:   アラームリミット 1:＝1、0:≠0
        ''
        ''   戻り値  :成功=0     失敗=0以外
        ''
        ''   機能説明    :
        ''   備考       :
        ''**********************************************

        Const __FUNCTION_NAME__ As String = "LaunchBreakOnOffWrite"

        ' A response shorter than 10 plus the request length makes Substring throw, which lands in
        ' the Catch and returns -9 without any further retry.
        Try
            '応答タイムアウトを設定（前回の値が残っている場合に戻してやらないといけない）
            m_CommTimeOut = g_Setting.TimeOutA

            Dim commandHead As String = "XL"
            Dim arg_type As String = "W"
            Dim request_data As String = CStr(isOn)
            Dim response_data As String = ""
            Dim errCode As Integer
            ' retry starts at 1 and the limit check runs after each mismatch, so the command is
            ' sent at most MaxRetry + 1 times. With MaxRetry = 2 the sends happen at retry 1, 2
            ' and 3, and the third mismatch returns -5.
            Dim retry As Integer = 1
            Do
                '処理が終了し、返信コマンドをResponse変数に格納する
                errCode = MakeCmdStrAndSendCmdStr(commandHead, arg_type, request_data, EOT, response_data, 10, "02")
                ' A send error ends the method at once; only echo mismatches are retried.
                If errCode <> 0 Then

                    Return errCode

                End If
                ' Compares only the slice of the response that has the request's length, so
                ' characters after the echo do not affect the match.
                If request_data = response_data.Substring(10, request_data.Length) Then

                    Exit Do

                End If
                ' The check comes after the comparison, so a matching echo on the last allowed
                ' attempt still succeeds.
                If retry > g_Setting.MaxRetry Then Return -5
                retry += 1
            Loop



            ' Runs only after the echo matched, so this digit is the value the device
            ' acknowledged.
            Me.m_LaunchBreakOnOff.Read = CInt(response_data.Substring(10, 1))

            Return 0

        Catch ex As Exception
            '失敗した時
            Return -9
        End Try

    End Function

#End Region

#Region "5.21 交互ガス流路"

    ''' <summary>
    ''' Indexed view of m_I2C, filled by AlternativeGasCheck. There is no bounds check here, so an
    ''' idx outside the array raises IndexOutOfRangeException to the caller.
    ''' </summary>
    Public Property cmdI2C(ByVal idx As Integer) As Byte
        '********************************************************************************
        '   機能      :設定-5.21 交互ガス流路情報
        '              EspCal_交互ガス流路の設定
        '
        '   パラメータ:交互ガス流路（０～７）
        '              0:空き、1:ZERO、2:SPAN、3:TLV
        '
        '   戻り値  : 交互ガス流路（０～７）
        '
        '   機能説明    :
        '   備考       :
        '********************************************************************************
        Get
            Return Me.m_I2C(idx)
        End Get
        Set(ByVal Value As Byte)
            Me.m_I2C(idx) = Value
        End Set
    End Property

    ''' <summary>
    ''' Indexed view of m_I2, filled by AlternativeGasRead and AlternativeGasWrite from the device
    ''' reply. The setter only changes the cache and sends nothing.
    ''' </summary>
    Public Property cmdI2(ByVal idx As Integer) As Byte
        '********************************************************************************
        '   機能      :設定-5.21 交互ガス流路
        '              EspCal_交互ガス流路の設定
        '
        '   パラメータ:交互ガス流路（０～７）
        '              1:フロー1～2:フロー3～4まで
        '
        '   戻り値  : 交互ガス流路（０～７）
        '
        '   機能説明    :
        '   備考       :
        '********************************************************************************
        Get
            Return Me.m_I2(idx)
        End Get
        Set(ByVal Value As Byte)
            Me.m_I2(idx) = Value
        End Set
    End Property

    ''' <summary>
    ''' Indexed view of m_I2D, the values AlternativeGasFactorRead converts with Hex2Single. Writing
    ''' through the setter does not reach the device.
    ''' </summary>
    Public Property cmdI2D(ByVal idx As Integer) As Single
        '********************************************************************************
        '   機能      :設定-5.21 交互ガス流路
        '              EspCal_交互ガス流路の設定
        '
        '   パラメータ:交互ガス流路（０～７）
        '              0:１ｍg/m3～80ppmvまで
        '
        '   戻り値  : 交互ガス流路（０～７）
        '
        '   機能説明    :
        '   備考       :
        '********************************************************************************
        Get
            Return Me.m_I2D(idx)
        End Get
        Set(ByVal Value As Single)
            Me.m_I2D(idx) = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads the alternating gas route digits with I2 R. After the last four characters are
    ''' dropped, the response is split on commas and the third field supplies one digit per route: a
    ''' field "0120300" yields m_I2 entries 0, 1, 2, 0, 3, 0, 0.
    ''' </summary>
    Function AlternativeGasRead() As Integer

        '********************************************************************************
        '   機能      :設定-5.21 交互ガス流路情報
        '              EspCal_交互ガス流路の設定
        '              1..n 未使用 0、使用 p
        '
        '   パラメータ:交互ガス流路セット
        '
        '   戻り値  :成功= RETURN_SUCCEED  失敗= RETURN_SUCCEED 以外
        '
        '   機能説明    :
        '   備考       : Bencにデフォルト値がないコマンドでは、とりあえず
        '********************************************************************************
        Const __FUNCTION_NAME__ As String = "AlternativeGasRead"

        Try
            '応答タイムアウトを設定（前回の値が残っている場合に戻してやらないといけない）
            m_CommTimeOut = g_Setting.TimeOutA
            Dim comannd_head As String = "I2"
            Dim arg_type As String = "R"
            Dim request_data As String = ""
            Dim response_data As String = ""
            Dim errCode As Integer
            Dim retArray As Array
            Dim i As Integer
            '処理が終了し、返信コマンドをResponse変数に格納する
            errCode = MakeCmdStrAndSendCmdStr(comannd_head, arg_type, request_data, EOT, response_data, 10, "02")
            If errCode <> 0 Then

                Return errCode

            End If
            ' A response shorter than four characters gives Mid a negative length, which throws
            ' and returns -9.
            response_data = Mid(response_data, 1, Len(response_data) - 4)
            retArray = Split(response_data, ",")
            ' Fills indices 0 through 6 only. If the field has fewer than seven characters, Mid
            ' returns an empty string and CByte throws, while the entries already written stay
            ' changed.
            For i = 0 To 6 Step 1
                Me.m_I2(i) = CByte(Mid(CStr(retArray(2)), i + 1, 1))
            Next

            Return 0

        Catch ex As Exception

            '失敗した時
            Return -9

        End Try

    End Function

    ''' <summary>
    ''' Sends dat unchanged with I2 W in a single attempt with no echo comparison. The reply is
    ''' parsed exactly as in AlternativeGasRead, so m_I2 holds what the device returned rather than
    ''' what was sent.
    ''' </summary>
    Function AlternativeGasWrite(ByVal dat As String) As Integer

        '********************************************************************************
        '   機能      :設定-5.21 交互ガス流路情報
        '              EspCal_交互ガス流路の設定
        '              1..n 未使用 0、使用 p
        '
        '   パラメータ:交互ガス流路セット
        '
        '   戻り値  :成功= RETURN_SUCCEED  失敗= RETURN_SUCCEED 以外
        '
        '   機能説明    :
        '   備考       : Bencにデフォルト値がないコマンドでは、とりあえず
        '********************************************************************************
        Const __FUNCTION_NAME__ As String = "AlternativeGasWrite"
        Try

            '応答タイムアウトを設定（前回の値が残っている場合に戻してやらないといけない）
            m_CommTimeOut = g_Setting.TimeOutA


            Dim comannd_head As String = "I2"
            Dim arg_type As String = "W"
            Dim request_data As String = dat
            Dim response_data As String = ""
            Dim errCode As Integer
            Dim retArray As Array
            Dim i As Integer
            '処理が終了し、返信コマンドをResponse変数に格納する
            errCode = MakeCmdStrAndSendCmdStr(comannd_head, arg_type, request_data, EOT, response_data, 10, "02")
            If errCode <> 0 Then

                Return errCode

            End If
            ' Same trimming and split as the read path, so the reply must use the same comma
            ' layout.
            response_data = Mid(response_data, 1, Len(response_data) - 4)
            retArray = Split(response_data, ",")
            For i = 0 To 6 Step 1
                Me.m_I2(i) = CByte(Mid(CStr(retArray(2)), i + 1, 1))
            Next

            Return 0
        Catch ex As Exception
            '失敗した時
            Return -9
        End Try

    End Function


    ''' <summary>
    ''' Queries with I2 C and parses the reply like AlternativeGasRead, but stores the seven digits
    ''' in m_I2C instead of m_I2.
    ''' </summary>
    Function AlternativeGasCheck() As Integer

        '********************************************************************************
        '   機能      :設定-5.21 交互ガス流路情報
        '              EspCal_交互ガス流路の設定
        '              1..n 未使用 0、使用 p
        '
        '   パラメータ:交互ガス流路セット
        '
        '   戻り値  :成功= RETURN_SUCCEED  失敗= RETURN_SUCCEED 以外
        '
        '   機能説明    :
        '   備考       : Bencにデフォルト値がないコマンドでは、とりあえず
        '********************************************************************************
        Const __FUNCTION_NAME__ As String = "AlternativeGasCheck"
        Try
            '応答タイムアウトを設定（前回の値が残っている場合に戻してやらないといけない）
            m_CommTimeOut = g_Setting.TimeOutA

            Dim comannd_head As String = "I2"
            Dim arg_type As String = "C"
            Dim request_data As String = ""
            Dim response_data As String = ""
            Dim errCode As Integer
            Dim retArray As Array
            Dim i As Integer
            '処理が終了し、返信コマンドをResponse変数に格納する
            errCode = MakeCmdStrAndSendCmdStr(comannd_head, arg_type, request_data, EOT, response_data, 10, "02")
            If errCode <> 0 Then

                Return errCode

            End If
            response_data = Mid(response_data, 1, Len(response_data) - 4)
            retArray = Split(response_data, ",")
            For i = 0 To 6 Step 1
                ' Route i takes the character at i + 1 of the third field, so route 0 is the
                ' field's first character.
                Me.m_I2C(i) = CByte(Mid(CStr(retArray(2)), i + 1, 1))
            Next

            Return 0
        Catch ex As Exception
            '失敗した時
            Return -9
        End Try

    End Function


    ''' <summary>
    ''' Requests route concentrations with I2 D. Unlike the digit parsers, each route here has its
    ''' own comma field, fields 2 through 8, and each is converted by Hex2Single into m_I2D.
    ''' </summary>
    Function AlternativeGasFactorRead() As Integer
        '********************************************************************************
        '   機能      :設定-5.21 交互ガス流路濃度
        '              EspCal_交互ガス流路濃度の設定
        '              1ないときは-1、他のときは実数を30個返す
        '              未使用=-1…文字列が"ゼロ"で始まるとき
        '
        '   パラメータ:交互ガス流路濃度セット
        '
        '   戻り値  :成功= RETURN_SUCCEED  失敗= RETURN_SUCCEED 以外
        '
        '   機能説明    :
        '   備考       :
        '********************************************************************************
        Const __FUNCTION_NAME__ As String = "AlternativeGasFactorRead"
        Try
            '応答タイムアウトを設定（前回の値が残っている場合に戻してやらないといけない）
            m_CommTimeOut = g_Setting.TimeOutA

            Dim comannd_head As String = "I2"
            Dim arg_type As String = "D"
            Dim request_data As String = ""
            Dim response_data As String = ""
            Dim errCode As Integer
            Dim retArray As Array
            Dim i As Integer
            '処理が終了し、返信コマンドをResponse変数に格納する
            errCode = MakeCmdStrAndSendCmdStr(comannd_head, arg_type, request_data, EOT, response_data, 10, "02")
            If errCode <> 0 Then

                Return errCode

            End If

            response_data = Mid(response_data, 1, Len(response_data) - 4)
            retArray = Split(response_data, ",")
            For i = 0 To 6 Step 1
                ' Route i reads field i + 2. A reply with fewer than nine fields throws part way
                ' and returns -9 after the earlier entries were stored.
                Me.m_I2D(i) = Hex2Single(CStr(retArray(i + 2)))
            Next

            Return 0
        Catch ex As Exception
            '失敗した時
            Return -9
        End Try
    End Function

#End Region


#Region "5.25 校正ガス流路群情報"

    ''' <summary>
    ''' Returns the cached group number for Index from m_CalGroup, last filled by CalGroupRead or
    ''' CalGroupWrite.
    ''' </summary>
    ReadOnly Property CalGroup(ByVal Index As Integer) As Integer
        '********************************************************************************
        '   機能    :設定-5.25 校正ガス流路群番号情報
        '            BaseCalibrationStation_校正ガス流路群番号情報の取得 応答(n)R
        '
        '   戻り値  : 校正ガス流路群番号
        '            校正ガス流路群番号(0~31)
        '
        '   機能説明    :
        '   備考       : 検討しなくてもよい
        '********************************************************************************
        Get

            Return m_CalGroup(Index)

        End Get
    End Property

    ''' <summary>
    ''' Reads calibration group numbers with LQ R, one decimal digit per entry, taken from
    ''' consecutive characters from position 10 with no separators.
    ''' </summary>
    Function CalGroupRead() As Integer
        '********************************************************************************
        '   機能    :設定-5.25 校正ガス流路群番号情報
        '            BaseCalibrationStation_校正ガス流路群番号情報の取得 応答(n)R
        '
        '   パラメータ:校正ガス流路群番号情報
        '              0= センサ信号校正
        '              1= 指針校正
        '
        '   戻り値  : 成功 = RETURN_SUCCEED  失敗 = RETURN_SUCCEED 以外
        '
        '   機能説明    :
        '   備考       : 検討しなくてもよい
        '********************************************************************************
        Const __FUNCTION_NAME__ As String = "CalGroupRead"
        Try
            Dim i As Integer
            '値を初期化
            For i = 0 To SensorCmd7Count - 1
                m_CalGroup(i) = 0
            Next


            '応答タイムアウトを設定（前回の値が残っている場合に戻してやらないといけない）
            m_CommTimeOut = g_Setting.TimeOutA

            Dim comannd_head As String = "LQ"
            Dim arg_type As String = "R"
            Dim request_data As String = ""
            Dim response_data As String = ""
            Dim errCode As Integer



            '処理が終了し、返信コマンドをResponse変数に格納する
            errCode = MakeCmdStrAndSendCmdStr(comannd_head, arg_type, request_data, EOT, response_data, 10, "02")
            If errCode <> 0 Then

                Return errCode

            End If


            For i = 0 To SensorCmd7Count - 1

                ' Entry i is the single character at 10 + i. With SensorCmd7Count = 3 and "102"
                ' from position 10, the groups become 1, 0 and 2.
                m_CalGroup(i) = CInt(response_data.Substring(10 + i, 1))

            Next


            Return 0
        Catch ex As Exception
            '失敗した時
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Writes calibration group numbers with LQ W by joining the first SensorCmd7Count entries of
    ''' dat with commas. It resends until the device echoes that text from position 10.
    ''' </summary>
    Function CalGroupWrite(ByVal dat() As Integer) As Integer
        '********************************************************************************
        '   機能      :設定-5.25 校正ガス流路群番号情報
        '             BaseCalibrationStation_校正ガス流路群番号情報セット 設定(n),E_CR_LF
        '
        '   パラメータ:校正ガス流路群番号情報
        '              0= センサ信号校正
        '              1= 指針校正
        '
        '   戻り値  :成功= RETURN_SUCCEED  失敗 = RETURN_SUCCEED 以外
        '
        '   機能説明    :
        '   備考       : 検討しなくてもよい
        '********************************************************************************
        Const __FUNCTION_NAME__ As String = "CalGroupWrite"
        Try
            '応答タイムアウトを設定（前回の値が残っている場合に戻してやらないといけない）
            m_CommTimeOut = g_Setting.TimeOutA
            Dim comannd_head As String = "LQ"
            Dim arg_type As String = "W"
            Dim request_data As String = ""
            Dim response_data As String = ""
            Dim retry As Integer = 1
            Dim errCode As Integer
            Dim i As Integer
            Dim sep As String = ""
            ' dat must hold at least SensorCmd7Count entries; a shorter array throws before
            ' anything is sent and returns -9. With dat = {1, 0, 2} the request is "1,0,2".
            For i = 0 To SensorCmd7Count - 1

                request_data &= sep & dat(i)
                sep = ","

            Next

            ' Same echo loop as LaunchBreakOnOffWrite: up to MaxRetry + 1 sends, -5 after the last
            ' mismatch, and send errors returned without retry.
            Do
                '処理が終了し、返信コマンドをResponse変数に格納する
                errCode = MakeCmdStrAndSendCmdStr(comannd_head, arg_type, request_data, EOT, response_data, 10, "02")
                If errCode <> 0 Then

                    Return errCode

                End If

                If request_data = response_data.Substring(10, request_data.Length) Then

                    Exit Do

                End If

                If retry > g_Setting.MaxRetry Then

                    Return -5

                End If

                retry += 1

            Loop

            For i = 0 To SensorCmd7Count - 1

                ' The cache is refilled by splitting the echoed slice on commas, so, unlike
                ' CalGroupRead, entries with more than one digit are kept whole.
                m_CalGroup(i) = CInt(response_data.Substring(10, request_data.Length).Split(","c)(i))

            Next

            Return 0
        Catch ex As Exception
            '失敗した時
            Return -9
        End Try
    End Function

#End Region


#Region "5.29 シリンダガス濃度情報"
    ''' <summary>
    ''' Exposes the whole m_LY value; LimitCylinderGRead fills its R.Lower.Ch and R.Upper.Ch arrays.
    ''' </summary>
    Property cmdLY() As ResponseLY
        '********************************************************************************
        '   機能    :設定-5.29 シリンダガス濃度情報
        '            EspCal_参照側シリンダガスの設定 応答 (L/H)R
        '
        '   パラメータ:
        '              0(L)
        '
        '   戻り値  : ガス濃度 89-2（1/2）0.0500～99.9500%
        '             89-2（2/2）
        '             89-3 （0.5%～44.5%)
        '             89-4 （0.5%～99.5%)
        '             JAPAN HIGH PERFORMANCE FACTORY
        '             89-4 （1/2）
        '             89-4 （2/2）
        '             89-5 （1/2）
        '             89-5 （2/2）
        '             JAPAN NORMAL FACTORY
        '             89-4 （1/2）
        '             89-4 （2/2）
        '             89-5 （1/2）
        '             89-5 （2/2）
        '
        '   機能説明    :
        '   備考       :
        '********************************************************************************
        Get
            Return Me.m_LY
        End Get
        Set(ByVal Value As ResponseLY)
            Me.m_LY = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads cylinder gas limit digits for one gas with LY R. gas is zero-padded to two digits, so
    ''' 3 is sent as "03"; PadLeft never shortens, so 123 is sent as "123".
    ''' </summary>
    Function LimitCylinderGRead(ByVal gas As Integer) As Integer
        '********************************************************************************
        '   機能    :設定-5.29.1.1 基本設定情報
        '
        '   パラメータ:ガス濃度(00-99)
        '              00(L)
        '              01-07(C)
        '
        '   戻り値  : 成功 = RETURN_SUCCEED  失敗 = RETURN_SUCCEED 以外
        '
        '   機能説明    :
        '   備考       :
        '********************************************************************************
        Const __FUNCTION_NAME__ As String = "LimitCylinderGRead"

        Try
            '応答タイムアウトを設定（前回の値が残っている場合に戻してやらないといけない）
            m_CommTimeOut = g_Setting.TimeOutA

            Dim comannd_head As String = "LY"
            Dim arg_type As String = "R"
            Dim request_data As String = CStr(gas).PadLeft(2, "0"c)
            Dim response_data As String = ""
            Dim errCode As Integer
            Dim retArray() As String
            Dim i As Integer
            Dim j As Integer

            '処理が終了し、返信コマンドをResponse変数に格納する
            errCode = MakeCmdStrAndSendCmdStr(comannd_head, arg_type, request_data, EOT, response_data, 10, "02")
            If errCode <> 0 Then

                Return errCode

            End If
            ' Strips the last four characters and splits on commas, as the alternating gas parsers
            ' do.
            response_data = Mid(response_data, 1, Len(response_data) - 4)
            retArray = Split(response_data, ",")

            ' The arrays in m_LY must already exist, and their lengths decide how many digits are
            ' read. The third field feeds Lower and the fourth feeds Upper, one character per
            ' element.
            For i = 0 To m_LY.R.Lower.Ch.Length - 1

                m_LY.R.Lower.Ch(i) = CByte(Mid(retArray(2), i + 1, 1))

            Next

            For j = 0 To m_LY.R.Upper.Ch.Length - 1

                ' A field shorter than the Upper array makes Mid return an empty string and CByte
                ' throw, returning -9 with Lower already updated.
                m_LY.R.Upper.Ch(j) = CByte(Mid(retArray(3), j + 1, 1))

            Next

            Return 0
        Catch ex As Exception
            '失敗した時
            Return -9
        End Try
    End Function

#End Region


#Region "5.32 確認ビープ音/灯火"

    ''' <summary>
    ''' Returns an entry of m_SetConfirmationBeep: index 0 holds the single digit and index 1 the
    ''' two-digit hex value parsed by the read and write methods.
    ''' </summary>
    ReadOnly Property SetConfirmationBeep(ByVal Index As Integer) As Integer
        '********************************************************************************
        '   機能      :設定-5.32 確認ビープ音
        '            BaseCalibrationStation_確認ビープ音／灯火 取得(R/S)R
        '
        '   パラメータ:確認ビープ音／灯火に対応する数字
        '   戻り値    :
        '             0 :Operation[4]Cal[5]Span[6]Other[7]
        '             1 :無音＝0、Operation＝1、Cal＝2、Span＝4、Other＝8 の和
        '　               理由:そもそも、出力が無意味
        '
        '   機能説明    :
        '   備考       :
        '********************************************************************************
        Get


            Return m_SetConfirmationBeep(Index)

        End Get
    End Property

    ''' <summary>
    ''' Reads the confirmation beep setting with XB R and caches it in m_SetConfirmationBeep.
    ''' </summary>
    Function SetConfirmationBeepRead() As Integer
        '********************************************************************************
        '   機能      :設定-5.32 確認ビープ音
        '            BaseCalibrationStation_確認ビープ音／灯火 取得(R/S)R
        '
        '   パラメータ:確認ビープ音／灯火に対応する数字
        '   戻り値    : 成功（=RETURN_SUCCEED）失敗(<>RETURN_SUCCEED)
        '             1 :無音＝0、Operation＝1、Cal＝2、Span＝4、Other＝8 の和
        '　               理由:そもそも、出力が無意味
        '
        '   機能説明    :
        '   備考       :
        '********************************************************************************
        Const __FUNCTION_NAME__ As String = "SetConfirmationBeepRead"
        Try

            ' This clears m_ConfirmationBeep.Read; the values parsed below are stored in
            ' m_SetConfirmationBeep, which this line does not touch.
            Me.m_ConfirmationBeep.Read = 0

            '応答タイムアウトを設定（前回の値が残っている場合に戻してやらないといけない）
            m_CommTimeOut = g_Setting.TimeOutA

            Dim comannd_head As String = "XB"
            Dim arg_type As String = "R"
            Dim request_data As String = ""
            Dim response_data As String = ""
            Dim errCode As Integer

            '処理が終了し、返信コマンドをResponse変数に格納する
            errCode = MakeCmdStrAndSendCmdStr(comannd_head, arg_type, request_data, EOT, response_data, 10, "02")
            If errCode <> 0 Then

                Return errCode

            End If

            ' Position 10 holds a decimal digit and positions 12 and 13 a hex pair, with position
            ' 11 skipped. A reply carrying "1,0F" from position 10 gives 1 and 15.
            m_SetConfirmationBeep(0) = CInt(response_data.Substring(10, 1))
            m_SetConfirmationBeep(1) = CInt("&H" & response_data.Substring(12, 2))

            Return 0
        Catch ex As Exception
            '失敗した時
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Writes the beep setting with XB W as typ, a comma and sec in hex, then echo-checks it the
    ''' same way LaunchBreakOnOffWrite does.
    ''' </summary>
    Function SetConfirmationBeepWrite(ByVal typ As Integer, ByVal sec As Integer) As Integer
        '********************************************************************************
        '   機能      :設定-5.32 確認ビープ音
        '            BaseCalibrationStation_確認ビープ音／灯火 取得(R/S)R
        '   パラメータ:確認ビープ音／灯火に対応する数字
        '   戻り値    : 成功（=RETURN_SUCCEED）失敗(<>RETURN_SUCCEED)
        '   機能説明    :
        '   備考       :
        '********************************************************************************
        Const __FUNCTION_NAME__ As String = "SetConfirmationBeepWrite"
        Try
            '応答タイムアウトを設定（前回の値が残っている場合に戻してやらないといけない）
            m_CommTimeOut = g_Setting.TimeOutA
            Dim comannd_head As String = "XB"
            Dim arg_type As String = "W"
            ' With typ = 1 and sec = 15 the request is "1,0F". Values of sec from 0 to 255 fit the
            ' two hex digits that the parse below reads back.
            Dim request_data As String = CStr(typ) & "," & Hex(sec).PadLeft(2, "0"c)
            Dim response_data As String = ""
            Dim retry As Integer = 1
            Dim errCode As Integer

            Do
                '処理が終了し、返信コマンドをResponse変数に格納する
                errCode = MakeCmdStrAndSendCmdStr(comannd_head, arg_type, request_data, EOT, response_data, 10, "02")
                If errCode <> 0 Then

                    Return errCode

                End If
                ' The echo must reproduce the whole "typ,HH" text, so a mismatch in either part
                ' causes a resend.
                If request_data = response_data.Substring(10, request_data.Length) Then

                    Exit Do

                End If
                If retry > g_Setting.MaxRetry Then Return -5
                retry += 1
            Loop

            ' Parsed from the verified echo at the same positions as in SetConfirmationBeepRead,
            ' so both methods leave the cache in one format.
            m_SetConfirmationBeep(0) = CInt(response_data.Substring(10, 1))
            m_SetConfirmationBeep(1) = CInt("&H" & response_data.Substring(12, 2))

            Return 0
        Catch ex As Exception
            '失敗した時
            Return -9
        End Try
    End Function

#End Region


#Region " 5.33 NCI "
    ''' <summary>
    ''' Holds the NCI character from ClearNCIRead. It is Nothing before a read and after failures
    ''' other than -3, an empty string after send error -3, and one character on success.
    ''' </summary>
    ReadOnly Property ClearNCI() As String
        Get
            '********************************************************************************
            '   機能      :設定-5.33 NCI 情報
            '            EspCal_NCI加 取得(R/S)R
            '
            '   パラメ  :NCI 加要求パルス
            '
            '   戻り値  :成功=RETURN_SUCCEED 失敗=RETURN_SUCCEED 以外
            '
            '   備考       :
            '********************************************************************************
            Return m_ClearNCI
        End Get
    End Property

    Function ClearNCIRead() As Integer
        '********************************************************************************
        '   機能      :設定-5.33 NCI
        '            EspCal_NCI加 取得(R/S)R
        '   パラメ  :なし
        '   戻り値  :NCI加要求パルス ’PULSE/上記以外（順調作動）：’OFF/NCI加内部スイッチON：’ON
        '   失敗= #Const RETURN_SUCCEED 失敗= #Const RETURN_SUCCEED 以外
        '   備考       :
        '********************************************************************************

        Const __FUNCTION_NAME__ As String = "ClearNCIRead"

        Try

            ' Resetting to Nothing first keeps a stale value from surviving a failed read.
            m_ClearNCI = Nothing

            '応答タイムアウトを設定（前回の値が残っている場合に戻してやらないといけない）
            m_CommTimeOut = g_Setting.TimeOutA

            Dim comannd_head As String = "MX"
            Dim arg_type As String = "R"
            Dim request_data As String = ""
            Dim response_data As String = ""
            Dim errCode As Integer

            '処理が終了し、返信コマンドをResponse変数に格納する
            errCode = MakeCmdStrAndSendCmdStr(comannd_head, arg_type, request_data, EOT, response_data, 10, "02")
            If errCode <> 0 Then

                ' Only send error -3 gets special treatment. The empty string lets callers tell
                ' this code apart from other failures, which leave Nothing.
                If errCode = -3 Then

                    m_ClearNCI = ""

                End If

                Return errCode

            End If

            ' On success exactly one character from position 10 is kept.
            m_ClearNCI = response_data.Substring(10, 1)

            Return 0

        Catch ex As Exception

            Return -9

        End Try

    End Function

    ''' <summary>
    ''' Returns m_NCItype as set by NCItypeRead or NCItypeWrite. -1 marks a read that ended with
    ''' send error -3, and 0 is what any other failed read leaves.
    ''' </summary>
    ReadOnly Property NCItype() As Integer
        Get
            '********************************************************************************
            '   機能      :設定-5.33 NCI タイプ情報
            '            EspCal_NCiタイプ 取得(R/S)R
            '
            '   パラメ  :NCI 加要求パルス
            '
            '   戻り値  :NCIタイプ 0→Transparent
            '                      1→Transparent with check
            '                      3→Transparent with latch
            '                      5→Transparent with check and latch
            '
            '   備考       :
            '********************************************************************************
            Return m_NCItype
        End Get
    End Property

    Function NCItypeRead() As Integer
        '********************************************************************************
        '   機能      :設定-5.33 NCI タイプ情報
        '            EspCal_NCiタイプ取得(R/S)R
        '   パラメ  :なし
        '   戻り値  :NCIタイプ 0→Transparent
        '                      1→Transparent with check
        '                      3→Transparent with latch
        '                      5→Transparent with check and latch
        '   失敗= #Const RETURN_SUCCEED 失敗= #Const RETURN_SUCCEED 以外
        '   備考       :
        '********************************************************************************

        Const __FUNCTION_NAME__ As String = "NCItypeRead"

        Try

            ' Reset to 0 before sending, so failures other than -3 leave 0 rather than an older
            ' type.
            m_NCItype = 0

            '応答タイムアウトを設定（前回の値が残っている場合に戻してやらないといけない）
            m_CommTimeOut = g_Setting.TimeOutA

            Dim comannd_head As String = "MY"
            Dim arg_type As String = "R"
            Dim request_data As String = ""
            Dim response_data As String = ""
            Dim errCode As Integer

            '処理が終了し、返信コマンドをResponse変数に格納する
            errCode = MakeCmdStrAndSendCmdStr(comannd_head, arg_type, request_data, EOT, response_data, 10, "02")
            If errCode <> 0 Then

                If errCode = -3 Then

                    ' -1 distinguishes send error -3 from the other failures.
                    m_NCItype = -1

                End If

                Return errCode

            End If

            ' The type is one decimal digit at position 10.
            m_NCItype = CInt(response_data.Substring(10, 1))

            Return 0

        Catch ex As Exception

            Return -9

        End Try

    End Function

    ''' <summary>
    ''' Sends the type with MY W in a single attempt without comparing the echo.
    ''' </summary>
    Function NCItypeWrite(ByVal dat As Integer) As Integer

        '********************************************************************************
        '   機能      :設定-5.33 NCI タイプ情報
        '             EspCal_NCiタイプ設定(R/S)W
        '   パラメ  :NCIタイプ 0→Transparent
        '                      1→Transparent with check
        '                      3→Transparent with latch
        '                      5→Transparent with check and latch
        '   戻り値  :なし
        '   失敗= #Const RETURN_SUCCEED 失敗= #Const RETURN_SUCCEED 以外
        '   備考       :
        '********************************************************************************

        Const __FUNCTION_NAME__ As String = "NCItypeWrite"

        Try

            '応答タイムアウトを設定（前回の値が残っている場合に戻してやらないといけない）
            m_CommTimeOut = g_Setting.TimeOutA

            Dim comannd_head As String = "MY"
            Dim arg_type As String = "W"
            Dim request_data As String = CStr(dat)
            Dim response_data As String = ""
            Dim errCode As Integer

            '処理が終了し、返信コマンドをResponse変数に格納する
            errCode = MakeCmdStrAndSendCmdStr(comannd_head, arg_type, request_data, EOT, response_data, 10, "02")
            If errCode <> 0 Then

                Return errCode

            End If

            ' The cache takes the digit from the device's reply, not from dat, so it shows what
            ' the device reports.
            m_NCItype = CInt(response_data.Substring(10, 1))

            Return 0

        Catch ex As Exception

            Return -9

        End Try

    End Function

    ''' <summary>
    ''' Returns the five-character NCI status from m_NCIstatus. It is "-----" after a read that
    ''' failed with send error -3, and Nothing after other read failures.
    ''' </summary>
    ReadOnly Property NCIstatus() As String
        Get
            '********************************************************************************
            '   機能      :設定-5.33 NCI 状態
            '            EspCal_NCi NC状態 取得(R/S)R
            '
            '   パラメ  :NCI状態
            '
            '   戻り値  :NCI 状態 Type A 項目 注記
            '              For Model1,9,72,96,981 :-----:Var: 規格以下：*L/L:
            '               For Model9_Talk-One: Var: 規格値範囲内：*OK:OVER
            '              :規格以上：*H/H
            '
            '   備考       :
            '********************************************************************************
            Return m_NCIstatus
        End Get
    End Property

    Function NCIstatusRead() As Integer

        '********************************************************************************
        '   機能      :設定-5.33 NCI 状態
        '            EspCal_NCi NC状態 取得(R/S)R
        '   パラメ  :なし
        '   戻り値  :NCI 状態 Type A 項目 注記
        '              For Model1,9,72,96,981 :-----:Var: 規格以下：*L/L:
        '               For Model9_Talk-One: Var: 規格値範囲内：*OK:OVER
        '              :規格以上：*H/H
        '
        '   失敗= #Const RETURN_SUCCEED 失敗= #Const RETURN_SUCCEED 以外
        '   備考       :
        '********************************************************************************

        Const __FUNCTION_NAME__ As String = "NCIstatusRead"

        Try

            ' Starts as Nothing so that a failure other than -3 does not keep a previous status.
            m_NCIstatus = Nothing

            '応答タイムアウトを設定（前回の値が残っている場合に戻してやらないといけない）
            m_CommTimeOut = g_Setting.TimeOutA

            Dim comannd_head As String = "MZ"
            Dim arg_type As String = "R"
            Dim request_data As String = ""
            Dim response_data As String = ""
            Dim errCode As Integer

            '処理が終了し、返信コマンドをResponse変数に格納する
            errCode = MakeCmdStrAndSendCmdStr(comannd_head, arg_type, request_data, EOT, response_data, 10, "02")
            If errCode <> 0 Then

                If errCode = -3 Then

                    ' Five dashes, the same width as a real status, mark a read that ended with
                    ' send error -3.
                    m_NCIstatus = "-----"

                End If

                Return errCode

            End If

            ' Exactly five characters from position 10 are kept. A shorter reply throws and
            ' returns -9 with the field still Nothing.
            m_NCIstatus = response_data.Substring(10, 5)

            Return 0

        Catch ex As Exception

            Return -9

        End Try

    End Function
    ''' <summary>
    ''' Sends dat with MZ W once, with no echo comparison.
    ''' </summary>
    Function NCIstatusWrite(ByVal dat As String) As Integer
        '********************************************************************************
        '   機能      :設定-5.33 NCI タイプ情報
        '             EspCal_NCiタイプ設定(R/S)W
        '   パラメ : NCI 状態
        '              For Model1,9,72,96,981 :-----:Var: 規格以下：*L/L:
        '               For Model9_Talk-One: Var: 規格値範囲内：*OK:OVER
        '              :規格以上：*H/H
        '   戻り値  :なし
        '   失敗= #Const RETURN_SUCCEED 失敗= #Const RETURN_SUCCEED 以外
        '   備考       :
        '********************************************************************************

        Const __FUNCTION_NAME__ As String = "NCIstatusWrite"

        Try

            '応答タイムアウトを設定（前回の値が残っている場合に戻してやらないといけない）
            m_CommTimeOut = g_Setting.TimeOutA

            Dim comannd_head As String = "MZ"
            Dim arg_type As String = "W"
            Dim request_data As String = dat
            Dim response_data As String = ""
            Dim errCode As Integer

            '処理が終了し、返信コマンドをResponse変数に格納する
            errCode = MakeCmdStrAndSendCmdStr(comannd_head, arg_type, request_data, EOT, response_data, 10, "02")
            If errCode <> 0 Then

                Return errCode

            End If

            ' Caches the five characters the reply carries from position 10, whatever dat was.
            m_NCIstatus = response_data.Substring(10, 5)

            Return 0

        Catch ex As Exception

            Return -9

        End Try

    End Function
#End Region


#Region " 5.41/42/43 BUMP cond/result/cmd "
    ''' <summary>
    ''' Reads bump conditions with BU R. From position 10 the reply holds three two-digit hex fields
    ''' and one decimal digit, separated by single characters: "1E,32,05,1" yields BumpTime 30,
    ''' threshold 50, BumpFailCalTime 5 and BumpFailCal 1.
    ''' </summary>
    Function BumpCondRead() As Integer
        '********************************************************************************
        '   機能      :設定-5.41.1 BUMP種別
        '              EspCal_バンプ種別取得(R/S)R
        '
        '   備考       :
        '********************************************************************************
        Const __FUNCTION_NAME__ As String = "BumpCondRead"

        Try

            ' Replacing m_BumpCond before sending means a failure leaves a fresh default structure
            ' instead of earlier values.
            m_BumpCond = New StructureCommandResponse40

            '応答タイムアウトを設定(前回の値が残っている場合に戻してやらないといけない)
            m_CommTimeOut = g_Setting.TimeOutA

            Dim comannd_head As String = "BU"
            Dim arg_type As String = "R"
            Dim request_data As String = ""
            Dim response_data As String = ""
            Dim errCode As Integer
            '処理を実行し、返信コマンドをResponse変数に格納する
            errCode = MakeCmdStrAndSendCmdStr(comannd_head, arg_type, request_data, EOT, response_data, 10, "02")
            If errCode <> 0 Then

                Return errCode

            End If

            ' Trim lets a space-padded field parse: " 5" becomes &H5, that is 5.
            m_BumpCond.BumpTime = CInt("&H" & response_data.Substring(10, 2).Trim)
            m_BumpCond.threshold = CInt("&H" & response_data.Substring(13, 2).Trim)
            m_BumpCond.BumpFailCalTime = CInt("&H" & response_data.Substring(16, 2).Trim)
            ' BumpFailCal is read as decimal, not hex, and only one character is taken.
            m_BumpCond.BumpFailCal = CInt(response_data.Substring(19, 1).Trim)

            Return 0
        Catch ex As Exception
            '失敗した時
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            ' Unlike the methods earlier in this class, the bump methods write the exception
            ' message and stack trace to g_AppLog before returning -9.
            Return -9
        End Try

    End Function

    ''' <summary>
    ''' Writes bump conditions with BU W in the same field layout that BumpCondRead parses. It makes
    ''' a single attempt with no echo comparison and refreshes m_BumpCond from the reply.
    ''' </summary>
    Function BumpCondWrite(ByVal BumpTime As Integer, ByVal threshold As Integer, ByVal BumpFailCalTime As Integer, ByVal BumpFailCal As Integer) As Integer
        '********************************************************************************
        '   機能    :設定-5.41.1 BUMP種別
        '            EspCal_バンプ種別取得(R/S)R
        '
        '   パラメータ:なし
        '
        '   戻り値  : RETURN_SUCCEED = 成功  <> RETURN_SUCCEED = 失敗
        '
        '   機能説明    :
        '   備考       :
        '********************************************************************************
        Const __FUNCTION_NAME__ As String = "BumpCondWrite"

        Try
            m_BumpCond = New StructureCommandResponse40

            '応答タイムアウトを設定(前回の値が残っている場合に戻してやらないといけない)
            m_CommTimeOut = g_Setting.TimeOutA

            Dim comannd_head As String = "BU"
            Dim arg_type As String = "W"
            ' BumpTime 30, threshold 50, BumpFailCalTime 5 and BumpFailCal 1 produce "1E,32,05,1".
            ' Values up to 255 keep each hex field at two characters, so the fixed parse positions
            ' stay aligned.
            Dim request_data As String = Hex(BumpTime).PadLeft(2, "0"c) & "," & Hex(threshold).PadLeft(2, "0"c) & "," & Hex(BumpFailCalTime).PadLeft(2, "0"c) & "," & BumpFailCal
            Dim response_data As String = ""
            Dim errCode As Integer

            '処理を実行し、返信コマンドをResponse変数に格納する
            errCode = MakeCmdStrAndSendCmdStr(comannd_head, arg_type, request_data, EOT, response_data, 10, "02")
            If errCode <> 0 Then

                Return errCode

            End If

            ' Same positions as BumpCondRead, so a reply in any other layout throws and returns -9
            ' with m_BumpCond left at its fresh default.
            m_BumpCond.BumpTime = CInt("&H" & response_data.Substring(10, 2).Trim)
            m_BumpCond.threshold = CInt("&H" & response_data.Substring(13, 2).Trim)
            m_BumpCond.BumpFailCalTime = CInt("&H" & response_data.Substring(16, 2).Trim)
            m_BumpCond.BumpFailCal = CInt(response_data.Substring(19, 1).Trim)

            Return 0
        Catch ex As Exception
            '失敗した時
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            Return -9
        End Try

    End Function


    Public Overrides Function BumpExec() As Integer
    End Function

    ''' <summary>
    ''' Runs a bump test with D2 W. The request carries the cradle serial number, the threshold and
    ''' one eight-character value per sensor channel. The reply is parsed into m_BumpResult.Read and
    ''' copied into m_SDMMailBump for flagged channels.
    ''' </summary>
    Overloads Function BumpExec(ByVal sensorValue() As Single) As Integer
        '********************************************************************************
        '   機能    :設定-5.43 バンプテスト実行 
        '
        '   戻り値  :成功=RETURN_SUCCEED エラーコード
        '
        '   機能説明    :
        '   備考       :
        '********************************************************************************
        Const __FUNCTION_NAME__ As String = "BumpExec"

        Try

            '応答タイムアウトを設定(前回の値が残っている場合に戻してやらないといけない)
            m_CommTimeOut = g_Setting.TimeOutA

            Dim commandHead As String = "D2"
            Dim argType As String = "W"
            ' The serial is right-padded to 20 characters, and the threshold goes through CInt and
            ' is left-padded with spaces to two characters, so 5 becomes " 5".
            Dim requestData As String = Cradle.SerialNumber.Read.PadRight(20) & "," & CInt(g_Setting.BumpTestThreshold).ToString.PadLeft(2, " "c)
            Dim responseData As String = ""
            Dim errCode As Integer
            '要求コマンドパラメータを作成する
            Dim i As Integer
            Dim sep As String = ""
            Dim temp As String = ""
            Dim str As String = ""
            Dim strGasEvent As String
            ' Builds the channel list in temp; sep starts empty, so the first value has no leading
            ' comma.
            For i = 0 To SensorCmdCount - 1

                ' -1 marks a channel with no value, which is sent as eight asterisks.
                If sensorValue(i) = -1.0F Then

                    temp &= sep & "*".PadRight(8, "*"c)

                Else

                    ' Formats the value with the channel's decimal point setting from
                    ' m_Point.Read.Point at width 8.
                    str = g_ClsOther.GasValueAtFormatSendPoint(True, sensorValue(i), Me.m_Point.Read.Point(i), 8)
                    temp &= sep & str
                    ' A formatted result of "*****" leaves the channel unflagged, and any other
                    ' result sets Yes. The method only ever sets Yes, so flags set by an earlier
                    ' call stay set.
                    If str = "*****" Then    'ポイントエラーの場合バンプは行わない

                    Else

                        Me.m_SDMMailBump(i).Yes = True

                    End If

                End If
                sep = ","
            Next
            ' After the loop sep is a comma whenever at least one channel exists. With
            ' SensorCmdCount = 2 and values {-1, v}, the tail is ",********," followed by v
            ' formatted.
            requestData &= sep & temp

            '処理を実行し、返信コマンドをResponseValue格納する
            errCode = MakeCmdStrAndSendCmdStr(commandHead, argType, requestData, EOT, responseData, 10, "02")
            ' A send error returns before any result field or mail entry is touched.
            If errCode <> 0 Then

                Return errCode

            End If

            'バンプ結果を取得
            Dim ch As Integer
            ' Channel ch's judgement is the digit at position 10 + ch - 1, so channels 1 to 4 read
            ' positions 10 to 13. PassFail is copied only for flagged channels.
            For ch = 1 To SensorCmdCount
                m_BumpResult.Read.judge(ch - 1) = CInt(responseData.Substring(10 + ch - 1, 1))   'JUDGE（ch・・・0：済み 1：未 ）
                If m_SDMMailBump(ch - 1).Yes Then m_SDMMailBump(ch - 1).PassFail = m_BumpResult.Read.judge(ch - 1)
            Next

            ' Each channel owns an 18-character block starting at 15 + (ch - 1) * 18: eight
            ' characters of result, one separator, eight of test value and one separator. Channel
            ' 1 uses 15–22 and 24–31, and channel 2 uses 33–40 and 42–49.
            For ch = 1 To SensorCmdCount
                strGasEvent = responseData.Substring(15 + (ch - 1) * 18, 8)         'GasEvent  
                ' The NODATA text maps to enumGasEventNODATA instead of being passed to CSngComma.
                If strGasEvent = enumGasEventNODATAStr Then
                    m_BumpResult.Read.result(ch - 1) = enumGasEventNODATA
                Else
                    m_BumpResult.Read.result(ch - 1) = CSngComma(responseData.Substring(15 + (ch - 1) * 18, 8))         'GasEvent
                End If
                ' The result field goes to After_TestResult, and the test field below goes to
                ' Before_TestGas.
                If m_SDMMailBump(ch - 1).Yes Then m_SDMMailBump(ch - 1).After_TestResult = m_BumpResult.Read.result(ch - 1)

                strGasEvent = responseData.Substring(24 + (ch - 1) * 18, 8)         'GasEvent  
                If strGasEvent = enumGasEventNODATAStr Then
                    m_BumpResult.Read.test(ch - 1) = enumGasEventNODATA
                Else
                    m_BumpResult.Read.test(ch - 1) = CSngComma(responseData.Substring(24 + (ch - 1) * 18, 8))
                End If
                If m_SDMMailBump(ch - 1).Yes Then m_SDMMailBump(ch - 1).Before_TestGas = m_BumpResult.Read.test(ch - 1)
            Next

            For ch = 1 To SensorCmdCount
                ' The date position is fixed at 87, which equals 15 + 4 × 18, right after four
                ' channel blocks. Every channel receives the same timestamp.
                m_BumpResult.Read.execDate(ch - 1) = yyMMddHHmmss2DateTime(responseData.Substring(87, 12))
                If m_SDMMailBump(ch - 1).Yes Then m_SDMMailBump(ch - 1).ResultTime = m_BumpResult.Read.execDate(ch - 1)
            Next

            Return 0
        Catch ex As Exception
            '失敗した時
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            ' Any exception, including a reply too short for the fixed positions, is logged and
            ' returns -9 with the earlier channels already updated.
            Return -9
        End Try

    End Function

#End Region

#End Region


End Class
