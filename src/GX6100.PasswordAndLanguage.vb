' Reads and writes instrument settings by exchanging short text commands: a
' concentration-calibration entry, over-range limits, password states, language, a display
' setting, initial values, leak settings and calibration-period settings. Each method sets
' m_CommTimeOut, sends a two-letter command with R (read) or W (write) and a payload through
' MakeCmdStrAndSendCmdStr, then parses fixed positions of the reply into cached fields that the
' matching properties return. In every reply handled here the payload starts at character 10, with
' comma-separated fields. Writes refill the cache from the device's reply, not from the arguments.
' Methods return 0 on success, pass through any nonzero send result, return -5 when an echo check
' still fails after the retry limit, and return -9 on any exception, including replies too short
' to parse.
Imports DockingE2.BaseCommunication

Partial Public Class GX6100
    Inherits BaseDevice

    '-------------------------------------------------------------------------------
    'SA【 燃焼・酸素濃度用、濃度校正】 ※
    ' 内容：使用するガス成分毎に呼び変える濃度校正テーブルの内容を読み書きします。
    'Return　0: 正常　－9:その他例外 -5:エラー
    '-------------------------------------------------------------------------------
    Public Overloads Function AutoCALDensityWrite(ByVal gas As Integer, ByVal dat As ResponseSA) As Integer
        ' Writes one concentration-calibration entry for gas and caches the values the device
        ' reports in m_SA. The payload is the gas number as two hex digits, a comma, the range
        ' character, and the data right-aligned in eight characters. For gas 10, RangeStr "1" and
        ' Data "12.5" that is "0A,1    12.5". The command is resent until the reply echoes this
        ' payload at offset 10.
        Dim strSplit As String()
        Dim command1 As String
        Dim command2 As String
        Dim strCheck As String
        Dim strResponse As String
        Dim retry As Integer

        Try
            ' m_CommTimeOut is a field of the device object, so each command sets it before
            ' sending rather than relying on whatever value an earlier command left.
            m_CommTimeOut = g_Setting.TimeOutA

            'データ書込
            command1 = "SA"
            command2 = "W"
            strCheck = ""
            strCheck = strCheck + gas.ToString("X2") + ","
            strCheck = strCheck + dat.R.RangeStr
            strCheck = strCheck + dat.R.Data.PadLeft(8)
            strResponse = ""
            retry = 1
            Do
                ' MakeCmdStrAndSendCmdStr fills strResponse. A nonzero result ends the method with
                ' that code straight away, with no retry.
                Dim wResult As Integer = MakeCmdStrAndSendCmdStr(command1, command2, strCheck, EndCodeEOT, strResponse, 10, "02")
                If wResult <> 0 Then
                    Return wResult
                End If
                ' A reply shorter than 10 plus the payload length makes Substring throw, and the
                ' Catch turns that into -9 instead of another attempt.
                If (strCheck = strResponse.Substring(10, strCheck.Length)) Then Exit Do

                ' retry counts the sends made so far, and this test comes after the comparison, so
                ' the last send is still checked. With MaxRetry 2 the command goes out at most
                ' three times before -5 is returned.
                If retry > g_Setting.MaxRetry Then
                    Return -5
                End If
                retry += 1
            Loop

            '末尾  
            strResponse = Mid(strResponse, 1, Len(strResponse) - 4)
            ' The last four reply characters were just cut off so they stay out of the final comma
            ' field. A reply under four characters makes Mid throw, which gives -9.
            strSplit = Split(strResponse, ",")
            ' Field 2 of the trimmed reply, read as hex, picks the m_SA slot, so "0A" updates
            ' m_SA(10). Field 3 is the range character followed by the data text.
            With m_SA(CByte("&H" & strSplit(2)))
                .R.RangeStr = Mid(strSplit(3), 1, 1)
                .R.Data = Mid(strSplit(3), 2)
                ' The numeric value uses the decimal-point entry cached in m_Point for the gas
                ' argument, not for the slot index taken from the reply.
                .R.Value = g_ClsOther.CheckToGasValuePoint(True, .R.Data, m_Point.Read.Point(gas))
            End With
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Indexed access to the limits cached by LimitCalConsRead. The index goes straight into m_S4,
    ''' so an index outside the array throws.
    ''' </summary>
    Public Property cmdS4(ByVal Idx As Integer) As ResponseS4
        Get
            Return m_S4(Idx)
        End Get
        Set(ByVal Value As ResponseS4)
            m_S4(Idx) = Value
        End Set
    End Property
    '-------------------------------------------------------------------------------
    'S4【 燃焼・オーバーレンジ用 】 ※
    ' 内容：隠し機能。希望のレンジ下限値より使用するガス校正範囲の下限値が大きい
    '       ときに使用するコマンドです。バーグラフの下限監視をするレンジ下限値を計
    '       算し直します。オーバーレンジの監視範囲が実際のレンジレベル（SWコマンド
    '       にて設定）より低濃度までの測定が出来ない場合に使用します。なおできあが
    '       った燃焼レンジ値ならびにオーバーレンジ下限・上限値は下表の計算式によっ
    '       て決定される値となります。このコマンドは濃度校正を行うたびに読み込む必
    '       要があります。
    '-------------------------------------------------------------------------------
    Public Function LimitCalConsRead(ByVal gas As Integer) As Integer
        ' Reads the over-range lower and upper limits for one gas into m_S4. It sends once, with
        ' no echo check or retry.
        Dim strSplit As String()
        Dim command1 As String
        Dim command2 As String
        Dim strCheck As String
        Dim strResponse As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA

            'データ読込
            command1 = "S4"
            command2 = "R"
            ' Here the gas number is sent in decimal, zero-padded to two digits, so 7 becomes "07"
            ' and 10 becomes "10". AutoCALDensityWrite instead sends hex "0A".
            strCheck = CStr(gas).PadLeft(2, "0"c)
            strResponse = ""
            Dim wResult As Integer = MakeCmdStrAndSendCmdStr(command1, command2, strCheck, EndCodeEOT, strResponse, 10, "02")
            If wResult <> 0 Then
                Return wResult
            End If

            '末尾
            strResponse = Mid(strResponse, 1, Len(strResponse) - 4)
            strSplit = Split(strResponse, ",")
            ' Field 2, read as hex, selects the m_S4 slot. Field 3 is the lower limit and field 4
            ' the upper limit, each a range character followed by data text.
            With m_S4(CByte("&H" & strSplit(2)))
                .R.LimitLower.RangeStr = Mid(strSplit(3), 1, 1)
                .R.LimitLower.Data = Mid(strSplit(3), 2)
                ' Both limits take their decimal point from the m_Point entry for the gas
                ' argument, the same way AutoCALDensityWrite does.
                .R.LimitLower.Value = g_ClsOther.CheckToGasValuePoint(True, .R.LimitLower.Data, m_Point.Read.Point(gas))
                .R.LimitUpper.RangeStr = Mid(strSplit(4), 1, 1)
                .R.LimitUpper.Data = Mid(strSplit(4), 2)
                .R.LimitUpper.Value = g_ClsOther.CheckToGasValuePoint(True, .R.LimitUpper.Data, m_Point.Read.Point(gas))
            End With
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' Filled by UserPasswordSetRead and UserPasswordSetWrite from the device reply.
    ''' </summary>
    Public ReadOnly Property UserPasswordOnOff() As StructureCommandResponse4
        Get
            Return m_UserPasswordOnOff
        End Get
    End Property
    Public ReadOnly Property UserPassword() As StructureCommandResponse9
        Get
            Return m_UserPassword
        End Get
    End Property

    '-------------------------------------------------------------------------------
    'ユーザーパスワードの設定／解除
    '       現在のユーザーパスワードの設定／解除状態を読み込みます。
    '-------------------------------------------------------------------------------
    Public Function UserPasswordSetRead() As Integer

        ' Sends MO with R and an empty payload. The reply carries the on/off flag as one character
        ' at offset 10 and the password as four characters at offset 12, just past the comma at
        ' offset 11.
        Try
            Dim command1 As String

            m_CommTimeOut = g_Setting.TimeOutA

            command1 = "MO"
            Dim command2 As String
            Dim command3 As String
            Dim strResponse As String
            command2 = "R"
            command3 = ""
            strResponse = ""
            Dim lngResult As Integer = MakeCmdStrAndSendCmdStr(command1, command2, command3, EndCodeEOT, strResponse, 10, "02")
            If lngResult <> 0 Then
                Return lngResult
            End If

            m_UserPasswordOnOff.Read = strResponse.Substring(10, 1)
            m_UserPassword.Read = strResponse.Substring(12, 4)

            Return 0


        Catch ex As Exception
            Return -9
        End Try
    End Function
    '-------------------------------------------------------------------------------
    'ユーザーパスワードの設定／解除
    '       現在のユーザーパスワードの設定／解除状態を設定します。
    '       無効にするとパスワード設定値に関わらず、メンテナンスパスワードによる
    '       保護が無効になります。
    '-------------------------------------------------------------------------------
    Public Function UserPasswordSetWrite(ByVal isOn As Integer, ByVal dat As String) As Integer
        ' Sends MO with W and the payload "isOn,dat", so 1 and "1234" give "1,1234". The reply is
        ' not compared with the payload. The cached flag and four-character password are whatever
        ' the device returns, so the properties show what the device reports rather than what was
        ' requested.
        Try
            Dim command1 As String
            command1 = "MO"

            Dim command2 As String
            Dim command3 As String
            Dim strResponse As String

            m_CommTimeOut = g_Setting.TimeOutA

            command2 = "W"
            command3 = isOn & "," & dat
            strResponse = ""
            Dim lngResult As Integer = MakeCmdStrAndSendCmdStr(command1, command2, command3, EndCodeEOT, strResponse, 10, "02")
            If lngResult <> 0 Then
                Return lngResult
            End If

            m_UserPasswordOnOff.Read = strResponse.Substring(10, 1)
            m_UserPassword.Read = strResponse.Substring(12, 4)

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function
    '--------------------------------------------------
    Public ReadOnly Property MaintePasswordOnOff() As StructureCommandResponse4
        Get
            Return m_MaintePasswordOnOff
        End Get
    End Property
    ''' <summary>
    ''' Filled by MaintePasswordSetRead and PasswordSetWrite.
    ''' </summary>
    Public ReadOnly Property MaintePassword() As StructureCommandResponse9
        Get
            Return m_MaintePassword
        End Get
    End Property

    '-------------------------------------------------------------------------------
    'メンテナンス系統のパスワードの設定／解除
    '       現在のメンテナンスパスワードの設定／解除状態を読み込みます。
    '-------------------------------------------------------------------------------
    Public Function MaintePasswordSetRead() As Integer


        ' Uses the same reply layout as the MO read, but with MP: flag at offset 10 and
        ' four-character password at offset 12.
        Try
            Dim command1 As String

            m_CommTimeOut = g_Setting.TimeOutA

            command1 = "MP"
            Dim command2 As String
            Dim command3 As String
            Dim strResponse As String
            command2 = "R"
            command3 = ""
            strResponse = ""
            Dim lngResult As Integer = MakeCmdStrAndSendCmdStr(command1, command2, command3, EndCodeEOT, strResponse, 10, "02")
            If lngResult <> 0 Then
                Return lngResult
            End If

            m_MaintePasswordOnOff.Read = strResponse.Substring(10, 1)
            m_MaintePassword.Read = strResponse.Substring(12, 4)

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function
    '-------------------------------------------------------------------------------
    'メンテナンス系統のパスワード保護の設定／解除
    '       現在のメンテナンスパスワードの設定／解除状態を設定します。
    '       無効にするとメンテナンスパスワードによる保護が無効になります。
    '-------------------------------------------------------------------------------
    Public Function PasswordSetWrite(ByVal isOn As Integer, ByVal dat As String) As Integer

        ' Sends MP, so it changes the maintenance password state and refreshes the MaintePassword
        ' properties, not the UserPassword ones. The payload is "isOn,dat", sent once with no echo
        ' check.
        Try


            Dim command1 As String

            m_CommTimeOut = g_Setting.TimeOutA

            command1 = "MP"
            Dim command2 As String
            Dim command3 As String
            Dim strResponse As String
            command2 = "W"
            command3 = isOn & "," & dat
            strResponse = ""
            Dim lngResult As Integer = MakeCmdStrAndSendCmdStr(command1, command2, command3, EndCodeEOT, strResponse, 10, "02")
            If lngResult <> 0 Then
                Return lngResult
            End If

            m_MaintePasswordOnOff.Read = strResponse.Substring(10, 1)
            m_MaintePassword.Read = strResponse.Substring(12, 4)

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function
    '--------------------------------------------------
    Public ReadOnly Property PasswordProtectOnOff() As StructureCommandResponse4
        Get
            ' Filled by PasswordProtectRead and PasswordProtectWrite.
            Return m_PasswordProtectOnOff
        End Get
    End Property
    '-------------------------------------------------------------------------------
    'パスワード保護の設定／解除
    '       詳細はパスワードプロテクト機能を参照してください。
    '-------------------------------------------------------------------------------
    Public Function PasswordProtectRead() As Integer

        ' The PG reply carries only a single flag character at offset 10 and has no password
        ' field.
        Try
            Dim command1 As String

            m_CommTimeOut = g_Setting.TimeOutA

            command1 = "PG"
            Dim command2 As String
            Dim command3 As String
            Dim strResponse As String
            command2 = "R"
            command3 = ""
            strResponse = ""
            Dim lngResult As Integer = MakeCmdStrAndSendCmdStr(command1, command2, command3, EndCodeEOT, strResponse, 10, "02")
            If lngResult <> 0 Then
                Return lngResult
            End If

            m_PasswordProtectOnOff.Read = strResponse.Substring(10, 1)


            Return 0


        Catch ex As Exception
            Return -9
        End Try

    End Function
    ''' <summary>
    ''' Writes the PG flag. isOn is converted to text implicitly, so 1 is sent as "1". The cached
    ''' flag comes from the reply, not from isOn.
    ''' </summary>
    Public Function PasswordProtectWrite(ByVal isOn As Integer) As Integer

        Try

            Dim command1 As String

            m_CommTimeOut = g_Setting.TimeOutA

            command1 = "PG"

            Dim command2 As String
            Dim command3 As String
            Dim strResponse As String
            command2 = "W"
            command3 = isOn
            strResponse = ""
            Dim lngResult As Integer = MakeCmdStrAndSendCmdStr(command1, command2, command3, EndCodeEOT, strResponse, 10, "02")
            If lngResult <> 0 Then
                Return lngResult
            End If

            m_PasswordProtectOnOff.Read = strResponse.Substring(10, 1)

            Return 0

        Catch ex As Exception
            Return -9
        End Try

    End Function
    Public Property Language() As Integer
        Get
            Return m_Language
        End Get
        Set(ByVal value As Integer)
            ' Only changes the cached value. No command is sent, so the device keeps its own
            ' setting until LanguageWrite runs.
            m_Language = value
        End Set
    End Property
    ''' <summary>
    ''' Reads the EJ code as two characters at offset 10, converted implicitly to Integer, so "05"
    ''' becomes 5. A non-numeric reply throws and gives -9.
    ''' </summary>
    Friend Function LanguageRead() As Integer

        Try


            Dim command1 As String

            m_CommTimeOut = g_Setting.TimeOutA

            command1 = "EJ"
            Dim command2 As String
            Dim command3 As String
            Dim strResponse As String
            command2 = "R"
            command3 = ""
            strResponse = ""
            Dim lngResult As Integer = MakeCmdStrAndSendCmdStr(command1, command2, command3, EndCodeEOT, strResponse, 10, "02")
            If lngResult <> 0 Then
                Return lngResult
            End If

            m_Language = strResponse.Substring(10, 2)


            Return 0

        Catch ex As Exception
            Return -9
        End Try

    End Function
    ''' <summary>
    ''' Sends the language code as two zero-padded digits, so 3 becomes "03". It then caches the two
    ''' digits the reply carries at offset 10, sending once without an echo check.
    ''' </summary>
    Friend Function LanguageWrite(ByVal Lang As Integer) As Integer

        Try

            Dim command1 As String

            m_CommTimeOut = g_Setting.TimeOutA

            command1 = "EJ"
            Dim command2 As String
            Dim command3 As String
            Dim strResponse As String
            command2 = "W"
            command3 = CStr(Lang).PadLeft(2, "0"c)
            strResponse = ""
            Dim lngResult As Integer = MakeCmdStrAndSendCmdStr(command1, command2, command3, EndCodeEOT, strResponse, 10, "02")
            If lngResult <> 0 Then
                Return lngResult
            End If

            m_Language = strResponse.Substring(10, 2)


            Return 0

        Catch ex As Exception
            Return -9
        End Try

    End Function
    '--------------------------------------------------
    Public Property EnableChinese() As Boolean
        Get
            Return m_EnableChinese
        End Get
        Set(ByVal value As Boolean)
            ' Like Language, this only changes the cached flag; EnableChineseWrite is what sends
            ' it.
            m_EnableChinese = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the CE flag. The character at offset 10 is compared numerically with 1, so "1" gives
    ''' True, "0" gives False, and a non-digit character throws and returns -9.
    ''' </summary>
    Friend Function EnableChineseRead() As Integer

        Try

            Dim command1 As String

            m_CommTimeOut = g_Setting.TimeOutA

            command1 = "CE"
            Dim command2 As String
            Dim command3 As String
            Dim strResponse As String
            command2 = "R"
            command3 = ""
            strResponse = ""
            Dim lngResult As Integer = MakeCmdStrAndSendCmdStr(command1, command2, command3, EndCodeEOT, strResponse, 10, "02")
            If lngResult <> 0 Then
                Return lngResult
            End If

            m_EnableChinese = IIf(strResponse.Substring(10, 1) = 1, True, False)

            Return 0

        Catch ex As Exception
            Return -9
        End Try

    End Function
    Friend Function EnableChineseWrite(ByVal enable As Boolean) As Integer

        Try

            Dim command1 As String
            command1 = "CE"

            Dim command2 As String
            Dim command3 As String
            Dim strResponse As String
            m_CommTimeOut = g_Setting.TimeOutA

            command2 = "W"
            ' IIf returns Object, which becomes the text "1" for True and "0" for False when
            ' stored in command3.
            command3 = IIf(enable, 1, 0)
            strResponse = ""
            Dim lngResult As Integer = MakeCmdStrAndSendCmdStr(command1, command2, command3, EndCodeEOT, strResponse, 10, "02")
            If lngResult <> 0 Then
                Return lngResult
            End If

            ' The flag cached after a write is the one in the reply, decoded the same way as in
            ' EnableChineseRead.
            m_EnableChinese = IIf(strResponse.Substring(10, 1) = 1, True, False)

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function
    '--------------------------------------------------
    Public ReadOnly Property DispSetting() As StructureCommandResponse4
        Get
            Return m_DispSetting
        End Get
    End Property

    Public Function DispSettingRead() As Integer

        Try

            ' Reset to 0 before sending, so a failed exchange leaves 0 in the cache rather than
            ' the previous value.
            m_DispSetting.Read = 0

            m_CommTimeOut = g_Setting.TimeOutA

            Dim command1 As String = "U8"
            Dim command2 As String
            Dim command3 As String
            Dim strResponse As String
            command2 = "R"
            command3 = ""
            strResponse = ""
            Dim lngResult As Integer = MakeCmdStrAndSendCmdStr(command1, command2, command3, EndCodeEOT, strResponse, 10, "02")
            If lngResult <> 0 Then
                Return lngResult
            End If

            m_DispSetting.Read = strResponse.Substring(10, 1)

            Return 0

        Catch ex As Exception
            Return -9
        End Try

    End Function
    ''' <summary>
    ''' Sends U8 W with OnOff as decimal text and resends until the reply echoes it at offset 10. It
    ''' makes at most MaxRetry + 1 sends before returning -5.
    ''' </summary>
    Public Function DispSettingWrite(ByVal OnOff As Integer) As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim command1 As String = "U8"
            Dim command2 As String
            Dim command3 As String
            Dim strResponse As String
            command2 = "W"
            command3 = OnOff
            strResponse = ""
            Dim retry As Integer = 1
            Do
                Dim lngResult As Integer = MakeCmdStrAndSendCmdStr(command1, command2, command3, EndCodeEOT, strResponse, 10, "02")
                If lngResult <> 0 Then
                    Return lngResult
                End If

                If (command3 = strResponse.Substring(10, command3.Length)) Then Exit Do

                If retry > g_Setting.MaxRetry Then
                    Return -5
                End If

                retry += 1
            Loop

            ' Only the first reply character is cached, taken after a matching echo.
            m_DispSetting.Read = strResponse.Substring(10, 1)

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' typ 0 returns the first OI field and typ 1 the second, which InitialGoWrite sends as bump
    ''' and cal. A value of -1 means the last read or write did not get as far as parsing that
    ''' field.
    ''' </summary>
    Public ReadOnly Property InitialGo(ByVal typ As Integer) As Short
        Get
            Return m_OI(typ)
        End Get
    End Property

    Public Function InitialGoRead() As Integer

        Try
            ' Both slots are set to -1 before sending, so an error return or exception leaves -1
            ' in any slot not yet parsed.
            m_OI(0) = -1
            m_OI(1) = -1

            m_CommTimeOut = g_Setting.TimeOutA

            'データ読込
            Dim command1 As String = "OI"
            Dim command2 As String
            Dim command3 As String
            Dim strResponse As String
            command2 = "R"
            command3 = ""
            strResponse = ""
            Dim lngResult As Integer = MakeCmdStrAndSendCmdStr(command1, command2, command3, EndCodeEOT, strResponse, 10, "02")
            If lngResult <> 0 Then
                Return lngResult
            End If

            ' Each value is one character, at offsets 10 and 12 on either side of the comma. If
            ' the first converts and the second throws, m_OI(0) holds the new value and m_OI(1)
            ' stays -1, and the method returns -9.
            m_OI(0) = CType(strResponse.Substring(10, 1), Short)
            m_OI(1) = CType(strResponse.Substring(12, 1), Short)

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function
    Public Function InitialGoWrite(ByVal bump As Integer, ByVal cal As Integer) As Integer
        Dim retry As Integer

        Try
            m_OI(0) = -1
            m_OI(1) = -1

            m_CommTimeOut = g_Setting.TimeOutA

            '初期値書込処理
            Dim command1 As String = "OI"
            Dim command2 As String
            Dim command3 As String
            Dim strResponse As String
            command2 = "W"
            ' The payload is "bump,cal", so 1 and 0 give "1,0". It is sent once with no echo
            ' comparison, and the cache takes what the reply reports.
            command3 = bump & "," & cal
            strResponse = ""
            retry = 1
            Dim wResult As Integer = MakeCmdStrAndSendCmdStr(command1, command2, command3, EndCodeEOT, strResponse, 10, "02")
            If wResult <> 0 Then
                Return wResult
            End If

            m_OI(0) = CType(strResponse.Substring(10, 1), Short)
            m_OI(1) = CType(strResponse.Substring(12, 1), Short)
            Return 0

        Catch ex As Exception
            Return -9
        End Try


    End Function
    Public ReadOnly Property Leak() As WBStructure
        Get
            ' Returns the leak settings cached by LeakRead or LeakWrite.
            Return m_WB
        End Get
    End Property
    Public Function LeakRead() As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim command1 As String = "WB"
            Dim command2 As String
            Dim command3 As String
            Dim strResponse As String
            command2 = "R"
            command3 = ""
            strResponse = ""
            Dim lngResult As Integer = MakeCmdStrAndSendCmdStr(command1, command2, command3, EndCodeEOT, strResponse, 10, "02")
            If lngResult <> 0 Then
                Return lngResult
            End If

            ' The WB reply holds three single-character fields at offsets 10, 12 and 14: on/off,
            ' FS and buzzer, in that order.
            m_WB.LeakOnOff = strResponse.Substring(10, 1)
            m_WB.LeakFS = strResponse.Substring(12, 1)
            m_WB.LeakBuzzer = strResponse.Substring(14, 1)

            Return 0


        Catch ex As Exception
            Return -9
        End Try
    End Function
    Public Function LeakWrite(ByVal isOn As Integer, ByVal fs As Integer, ByVal buzzer As Integer) As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim command1 As String = "WB"
            Dim command2 As String
            Dim command3 As String
            Dim strResponse As String
            command2 = "W"
            ' The payload is "isOn,fs,buzzer", for example "1,0,1". It is sent once, and the cache
            ' is refilled from the same reply positions LeakRead uses.
            command3 = isOn & "," & fs & "," & buzzer
            strResponse = ""
            Dim lngResult As Integer = MakeCmdStrAndSendCmdStr(command1, command2, command3, EndCodeEOT, strResponse, 10, "02")
            If lngResult <> 0 Then
                Return lngResult
            End If

            m_WB.LeakOnOff = strResponse.Substring(10, 1)
            m_WB.LeakFS = strResponse.Substring(12, 1)
            m_WB.LeakBuzzer = strResponse.Substring(14, 1)

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function
    Public Overrides Function CalibrationIntervalRead() As Integer

        Try
            ' Reset to 0 first, so a failure, or a reply whose first payload character equals
            ' CH_ACK, leaves 0.
            m_CalibrationInterval.Read = 0

            m_CommTimeOut = g_Setting.TimeOutA

            'データ読込
            Dim command1 As String = "SC"
            Dim command2 As String
            Dim command3 As String
            Dim strResponse As String
            command2 = "R"
            command3 = ""
            strResponse = ""
            Dim wResult As Integer = MakeCmdStrAndSendCmdStr(command1, command2, command3, EndCodeEOT, strResponse, 10, "02")
            If wResult <> 0 Then
                Return wResult
            End If

            ' Otherwise the four characters at offset 10 are parsed as hex, so "00B4" stores 180.
            If strResponse.Substring(10, 1) <> CH_ACK Then m_CalibrationInterval.Read = CType("&H" & strResponse.Substring(10, 4), Integer)

            Return 0

        Catch ex As Exception
            Return -9
        End Try

    End Function
    Public Overrides Function CalibrationIntervalWrite(ByVal calibrationPeriod As Integer) As Integer

        Try

            m_CommTimeOut = g_Setting.TimeOutA

            Dim command1 As String = "SC"
            Dim command2 As String
            Dim command3 As String
            Dim strResponse As String
            Dim retry As Integer
            command2 = "W"
            ' Encodes the period as hex padded to four digits, so 180 becomes "00B4". Only values
            ' from 0 to 65535 fit the four-digit field that the parse below reads.
            command3 = Hex(calibrationPeriod).PadLeft(4, "0"c)
            strResponse = ""
            retry = 1
            Do
                Dim wResult As Integer = MakeCmdStrAndSendCmdStr(command1, command2, command3, EndCodeEOT, strResponse, 10, "02")
                If wResult <> 0 Then
                    Return wResult
                End If

                ' Uses the same echo-and-retry pattern as DispSettingWrite: at most MaxRetry + 1
                ' sends, then -5.
                If (command3 = strResponse.Substring(10, command3.Length)) Then Exit Do

                If retry > g_Setting.MaxRetry Then
                    Return -5
                End If

                retry += 1
            Loop

            ' After a matching echo, the stored value is parsed from the echoed hex digits, not
            ' copied from calibrationPeriod.
            m_CalibrationInterval.Read = CType("&H" & strResponse.Substring(10, 4), Integer)

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function
    Public Overrides Function CalibrationReminderRead() As Integer

        Try
            ' The SD reminder flag follows the SC read pattern: reset to 0, then one character at
            ' offset 10 is stored unless it equals CH_ACK.
            m_CalibrationReminder.Read = 0

            m_CommTimeOut = g_Setting.TimeOutA

            'データ読込
            Dim command1 As String = "SD"
            Dim command2 As String
            Dim command3 As String
            Dim strResponse As String
            command2 = "R"
            command3 = ""
            strResponse = ""
            Dim wResult As Integer = MakeCmdStrAndSendCmdStr(command1, command2, command3, EndCodeEOT, strResponse, 10, "02")
            If wResult <> 0 Then
                Return wResult
            End If

            If strResponse.Substring(10, 1) <> CH_ACK Then m_CalibrationReminder.Read = strResponse.Substring(10, 1)

            Return 0

        Catch ex As Exception
            Return -9
        End Try

    End Function
    Public Overrides Function CalibrationReminderWrite(ByVal isOn As Integer) As Integer

        Try

            m_CommTimeOut = g_Setting.TimeOutA

            Dim command1 As String = "SD"
            Dim command2 As String
            Dim command3 As String
            Dim strResponse As String
            Dim retry As Integer
            command2 = "W"
            ' isOn is sent as its decimal text. The reply must echo it at offset 10 within
            ' MaxRetry + 1 sends, or -5 is returned.
            command3 = isOn
            strResponse = ""
            retry = 1
            Do
                Dim wResult As Integer = MakeCmdStrAndSendCmdStr(command1, command2, command3, EndCodeEOT, strResponse, 10, "02")
                If wResult <> 0 Then
                    Return wResult
                End If

                If (command3 = strResponse.Substring(10, command3.Length)) Then Exit Do

                If retry > g_Setting.MaxRetry Then
                    Return -5
                End If

                retry += 1
            Loop

            m_CalibrationReminder.Read = strResponse.Substring(10, 1)

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function
    Public Overrides Function CalibrationPeriodCheckMethodRead() As Integer

        Try
            ' The SM check method follows the same pattern: reset to 0, and the single character
            ' at offset 10 is trimmed and stored unless it equals CH_ACK.
            m_CalibrationPeriodCheckMethod.Read = 0

            m_CommTimeOut = g_Setting.TimeOutA

            'データ読込
            Dim command1 As String = "SM"
            Dim command2 As String
            Dim command3 As String
            Dim strResponse As String
            command2 = "R"
            command3 = ""
            strResponse = ""
            Dim wResult As Integer = MakeCmdStrAndSendCmdStr(command1, command2, command3, EndCodeEOT, strResponse, 10, "02")
            If wResult <> 0 Then
                Return wResult
            End If

            If strResponse.Substring(10, 1) <> CH_ACK Then m_CalibrationPeriodCheckMethod.Read = strResponse.Substring(10, 1).Trim

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function
    Public Overrides Function CalibrationPeriodCheckMethodWrite(ByVal checkMethod As Integer) As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim command1 As String = "SM"
            Dim command2 As String
            Dim command3 As String
            Dim strResponse As String
            Dim retry As Integer
            command2 = "W"
            ' checkMethod is sent as decimal text, so 2 becomes "2". It is resent until echoed, as
            ' in the other calibration writes.
            command3 = checkMethod
            strResponse = ""
            retry = 1
            Do
                Dim wResult As Integer = MakeCmdStrAndSendCmdStr(command1, command2, command3, EndCodeEOT, strResponse, 10, "02")
                If wResult <> 0 Then
                    Return wResult
                End If

                If (command3 = strResponse.Substring(10, command3.Length)) Then Exit Do

                If retry > g_Setting.MaxRetry Then
                    Return -5
                End If

                retry += 1
            Loop

            ' The cached method is the trimmed first reply character, taken only after the echo
            ' matched.
            m_CalibrationPeriodCheckMethod.Read = strResponse.Substring(10, 1).Trim

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function
    Public Property cmdSW() As ResponseByteChCmd
        Get
            ' Plain get and set over the cached m_SW; neither accessor sends a command.
            Return m_SW
        End Get
        Set(ByVal Value As ResponseByteChCmd)
            m_SW = Value
        End Set
    End Property


End Class
