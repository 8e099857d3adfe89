Imports DockingE2.General


Partial Public Class frmDeviceGXForce
    Inherits Form

#Region "Method"


    ''' <summary>
    ''' 前画面から連続遷移の場合の更新
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RefreshDevice()
        Dim ds As OleDb.OleDbDataReader
        Dim db As OleDbCon = Nothing
        Dim strMsg As String
        Dim SqlCmd As String

        Dim csvstr As String
        Dim csvarray As Array
        Dim i As Integer
        Dim mode As String
        Dim strArray() As String

        Try
            ' This runs inside the Try, so a failure here also shows Message000.
            Call SensorSetup()

            '最新のDBに接続
            db = New OleDbCon(g_Setting.DataLocation, "<DB_PASSWORD>", 1000, 10)

            'GXFORCEテーブルを選択するＳＱＬ文
            SqlCmd = "SELECT "
            ' The reads below by position (0 to 17) follow this column order, so inserting or
            ' moving a column before BLE_ROMNO shifts them. The two '-' literals fill positions 18
            ' and 19, and nothing reads them. Columns from LP onward are read by name through
            ' GetOrdinal, so their order is free.
            SqlCmd = SqlCmd & " MODEL, SERIALNO, STATIONID, USERID, DATE_TIME,"
            SqlCmd = SqlCmd & " LOAD_DATE, OPERATOR, [NOTE], TREND_CYCLE, ROMNO,"
            SqlCmd = SqlCmd & " [SUM], CRADLE_ROMNO, CRADLE_SUM, CRADLE_SERIALNO, SUB_ROMNO,"
            SqlCmd = SqlCmd & " BLE_ROMNO, GAS_TABLE_VER, GAS_TABLE_SUM, '-', '-', "
            SqlCmd = SqlCmd & "LP ,"        'Comment()="0=LEL,1=ISOBUTANE,2=--,3--,4=-- 高分解能ありorなし 
            SqlCmd = SqlCmd & "LPSTR ,"     'Comment()="StrAPのリスト Isobutaneの時のみ
            SqlCmd = SqlCmd & "US ,"        'Comment()="表示抑制有り false,無し true 
            SqlCmd = SqlCmd & "UZ ,"        'Comment()="表示フォロワ有り false,無し true
            SqlCmd = SqlCmd & "W9 ,"        'Comment()="ポンプ=指定,電池=指定
            SqlCmd = SqlCmd & "BS ,"        'Comment()="０～９９
            SqlCmd = SqlCmd & "UJ ,"        'Comment()="販売先 0=国内仕向け,1=海外仕向け,2=OEM,3=JG license"
            SqlCmd = SqlCmd & "XT ,"        'Comment()="バックライト秒
            SqlCmd = SqlCmd & "GT ,"        'long energy
            SqlCmd = SqlCmd & "GY ,"        'Long Life Display (LEL only)
            SqlCmd = SqlCmd & "LJ ,"        'LEL temperature compensation strategy
            SqlCmd = SqlCmd & "LK ,"        '&H7FFF
            SqlCmd = SqlCmd & "PN ,"        '
            SqlCmd = SqlCmd & "AP ,"        'アラームラッチあり：1
            SqlCmd = SqlCmd & "AM ,"        'A1=1,TWA=0
            SqlCmd = SqlCmd & "AF ,"        'アラーム機能 true,false Call Unit Immediately At Alarm
            SqlCmd = SqlCmd & "B0 ,"        'Comment=" stealth mode "
            SqlCmd = SqlCmd & "AB ,"        'Alarm Buzzer HIGH
            SqlCmd = SqlCmd & "XB ,"        'Comment="0=無し,1=消音limit2=cal return,ブザー＊１0～4s   
            SqlCmd = SqlCmd & "MY ,"        'Comment="基本的にＯＮ  true = Call Unit At NCI"
            SqlCmd = SqlCmd & "MZ ,"        'Comment="true=weeken,false=everydate"
            SqlCmd = SqlCmd & "SC ,"        'Comment="Cal Interval =(([SC]-1)*10)+50 
            SqlCmd = SqlCmd & "SD ,"        'Comment="校正期限表示"
            SqlCmd = SqlCmd & "SM ,"        'Comment="校正期限 0=有効 1=無効 2=常に有効"
            SqlCmd = SqlCmd & "BK ,"        'Comment="BUMP 期限
            SqlCmd = SqlCmd & "BJ ,"        'Comment="bump_remainder"
            SqlCmd = SqlCmd & "BL ,"        'Comment="bump期限 0=有効 1=無効 2=常に有効"

            SqlCmd = SqlCmd & "MR ,"        'Comment="Notice items,Typeを検索  true = check on"
            SqlCmd = SqlCmd & "BU ,"        'Comment="Pump_Bump_Time"
            SqlCmd = SqlCmd & "U7 ,"        'Comment="赤外線 (IrDA Connection at Anytime)
            SqlCmd = SqlCmd & "XI ,"        'Comment="Iso時＝０"
            SqlCmd = SqlCmd & "XL ,"        'Comment="連続動作=true || false  昼休み機能"
            SqlCmd = SqlCmd & "JZ ,"        'Comment=" キー操作音=true || false"
            SqlCmd = SqlCmd & "U8 ,"        'Comment="D Mode　＝true || false"
            SqlCmd = SqlCmd & "SJ ,"        'Comment="０＝true 電源投入時自動ゼロトラック機能 ＝ true || false"
            SqlCmd = SqlCmd & "SG ,"        'Comment="デマンドゼロ機能＝true || false"
            SqlCmd = SqlCmd & "OI ,"        'Comment="ANY, GO, NO-GO, ANY,GO,NO-GO"
            SqlCmd = SqlCmd & "X8 ,"        'Comment="ポンプ停止時の濃度表示 Display Last Reading at Pump Off"
            SqlCmd = SqlCmd & "XA ,"        'Comment="オートレンジ機能 Auto Range Allowed"
            SqlCmd = SqlCmd & "WB ,"        'Comment="リークテスト機能＝true || false"
            SqlCmd = SqlCmd & "MO ,"        'Comment="ユーザーパスワード=true || false"
            SqlCmd = SqlCmd & "MP ,"        'Comment="メンテナンスパスワード=true || false"
            SqlCmd = SqlCmd & "PG ,"        'Comment="パスワード保護設定=true || false"
            SqlCmd = SqlCmd & "XW ,"        'Comment="ログメモリーの記録方法  0=stop modeにする, 1=上書き"
            SqlCmd = SqlCmd & "EN ,"        'comment="EN = true, CSA = false"
            SqlCmd = SqlCmd & "UO "         'comment="0-4"
            SqlCmd = SqlCmd & " FROM IDS,"
            SqlCmd = SqlCmd & " GXFORCE"
            SqlCmd = SqlCmd & "  WHERE "
            SqlCmd = SqlCmd & "      IDS.ID = " & m_ID
            SqlCmd = SqlCmd & "  AND IDS.ID = GXFORCE.ID"

            'レコードを取得
            ds = db.SelectSql(SqlCmd)
            ' The result of Read is not checked. If no row matches m_ID, the first GetValue throws
            ' and the Catch shows Message000.
            ds.Read()

            mode = ds.GetValue(0)

            '見出し部
            txtHeaderModel.Text = mode
            txtHeaderSerialNo.Text = ds.GetValue(1)
            cmbStationID.SelectedItem = ds.GetValue(2)
            cmbUserID.SelectedItem = ds.GetValue(3)
            txtHeaderStationID.Text = ds.GetValue(2)
            txtHeaderUserID.Text = ds.GetValue(3)
            txtHeaderDateTime.Text = Format(ds.GetValue(4), "G")
            txtHeaderLoadDate.Text = Format(ds.GetValue(5), "G")
            txtHeaderSNO.Text = g_ClsStringHandler.DBNull2NullStr(ds.GetValue(13))
            '全体
            txtSerialNo.Text = ds.GetValue(1)
            txtStationID.Text = ds.GetValue(2)
            txtUserID.Text = ds.GetValue(3)
            nudSamInterval.Value = g_ClsStringHandler.DBNull2Zero(ds.GetValue(8))
            '
            txtRomNo.Text = ds.GetValue(9)
            txtSUM.Text = g_ClsStringHandler.DBNull2NullStr(ds.GetValue(10))
            txtMemo.Text = g_ClsStringHandler.DBNull2NullStr(ds.GetValue(7))
            txtOperator.Text = g_ClsStringHandler.DBNull2NullStr(ds.GetValue(6))
            '-----------------------------------------------------------------------------------------------
            ' show "Cradle ROM number"
            txtCradleRomNo.Text = Mid(ds.GetValue(11), 1, 5) & " " & Mid(ds.GetValue(11), 7, 5)
            ' show "Cradle SUM number"
            txtCradleSUM.Text = Mid(ds.GetValue(12), 1, 4) & " " & Mid(ds.GetValue(12), 6, 4)
            '
            txtSUBROM.Text = ds.GetValue(14)
            txtGasVer.Text = g_ClsStringHandler.DBNull2NullStr(ds.GetValue(16))
            txtGasSUM.Text = g_ClsStringHandler.DBNull2NullStr(ds.GetValue(17))

            'CAL間隔
            nudCalInterval.Value = g_ClsStringHandler.DBNull2Zero(ds.GetValue(ds.GetOrdinal("SC")))
            'バックライト表示時間
            nudBacklight.Value = ds.GetValue(ds.GetOrdinal("XT"))
            'ビープ
            csvstr = ds.GetValue(ds.GetOrdinal("XB"))               'Comment="0=無し,1=消音消音2=cal return,ブザー＊       
            ' XB holds tab-separated fields. Field 0 is the index into the seven beep items added
            ' next, so the item order must match the stored values 0 to 6. Field 1 is the beep
            ' time.
            csvarray = csvstr.Split(Chr(Keys.Tab))
            cmbBeep.Items.Clear()
            cmbBeep.Items.Add("OFF")
            cmbBeep.Items.Add("LED")
            cmbBeep.Items.Add("BUZZER")
            cmbBeep.Items.Add("LED+BUZZER")
            cmbBeep.Items.Add("BUMP/CAL")
            cmbBeep.Items.Add("ALARM ALERT")
            cmbBeep.Items.Add("BUMP/CAL/ALARM")
            ' The items are added first because Clear empties the list, and any index would be out
            ' of range before they are added.
            cmbBeep.SelectedIndex = csvarray(0)
            nudBeepTime.Value = CInt(csvarray(1))
            ' A stored time of 0 is shown as 0.5, and m_nudBeepTime keeps this adjusted value
            ' rather than the raw 0.
            If nudBeepTime.Value = 0 Then
                nudBeepTime.Value = 0.5
            End If

            m_nudBeepTime = nudBeepTime.Value

            'NCI セットアップ
            chkNCI.Checked = ds.GetValue(ds.GetOrdinal("MY"))         'Comment="基本的にＯＮ  true = Call Unit At NCI"
            'CAL LIMIT
            chkCalLimitDisp.Checked = g_ClsStringHandler.DBNull2Zero(ds.GetValue(ds.GetOrdinal("SD"))) 'Comment="校正期限表示"
            '0 = ENABLE              
            '1 = DISABLE            
            '2 = SET TO NONE        
            '表示順に注意
            'SM=0 ENABLE
            'SM=1 DISABLE
            'SM=2 SET TO NONE
            Select Case CInt(ds.GetValue(ds.GetOrdinal("SM")))           'Comment="校正期限 0=有効 1=無効 2=常に有効     
                Case 0
                    rdoCalLimitTypeEnable.Checked = True
                Case 1
                    rdoCalLimitTypeDisable.Checked = True
                Case 2
                    rdoCalLimitTypeNone.Checked = True
                ' Any value other than 0 to 2 falls back to Enable. The bump and notice selections
                ' follow the same rule.
                Case Else
                    rdoCalLimitTypeEnable.Checked = True
            End Select

            '昼休み機能
            chkLunchBreak.Checked = ds.GetValue(ds.GetOrdinal("XL"))       'Comment="連続動作=true || false  昼休み機能"
            'キー操作音
            chkKeyTone.Checked = ds.GetValue(ds.GetOrdinal("JZ"))       'Comment=" キー操作音=true || false"
            'D Mode
            chkDModeSetting.Checked = ds.GetValue(ds.GetOrdinal("U8"))       'Comment="D Mode　＝true || false"

            'Gas Test InitialGo
            csvstr = ds.GetValue(ds.GetOrdinal("OI"))                'Comment="ANY, GO, NO-GO, ANY,GO,NO-GO"
            'bump                                                   
            chkBumpInitialGo.Checked = IIf(Mid(csvstr, 1, 1) = 1, True, False)
            'cal                                                    
            chkCalInitialGo.Checked = IIf(Mid(csvstr, 3, 1) = 1, True, False)

            'User Password
            csvstr = ds.GetValue(ds.GetOrdinal("MO"))
            ' Character 1 is the enable flag and characters 3 to 6 are the password. For example,
            ' "1,1234" gives checked and "1234". MP below uses the same layout.
            chkUserPassword.Checked = IIf(Mid(csvstr, 1, 1) = "1", True, False)
            txtUserPassword.Text = Mid(csvstr, 3, 4)

            'Log Memory Full Condition
            chkLogOverwirte.Checked = ds.GetValue(ds.GetOrdinal("XW"))          'Comment="ログメモリーの記録方法 stop mode = 0, 上書き = 1"

            '----------
            'Bump Setup
            '----------
            'Bump Interval
            nudBumpInterval.Value = CInt(ds.GetValue(ds.GetOrdinal("BK")))            'Comment="BUMP 期限
            'Remainer Warning same as Cal 
            chkBumpRemainder.Checked = CInt(ds.GetValue(ds.GetOrdinal("BJ")))         'Comment="bump_remainder"
            'LimitType
            Select Case CInt(ds.GetValue(ds.GetOrdinal("BL")))                'Comment="bump期限 0=有効 1=無効 2=常に有効
                Case 0
                    rdoBumpLimitTypeEnable.Checked = True
                Case 1
                    rdoBumpLimitTypeDisable.Checked = True
                Case 2
                    rdoBumpLimitTypeNone.Checked = True
                Case Else
                    rdoBumpLimitTypeEnable.Checked = True
            End Select

            csvstr = ds.GetValue(ds.GetOrdinal("BU"))
            ' BU must hold four tab fields: bump time, threshold, cal-after-bump time and
            ' cal-after-bump flag. With fewer fields, indexing throws into the Catch.
            csvarray = csvstr.Split(Chr(Keys.Tab))
            nudBumpTime.Value = CInt(csvarray(0))
            nudBumpThreshold.Value = CInt(csvarray(1))
            nudCalAfterBump.Value = CInt(csvarray(2))
            chkCalAfterBump.Checked = CInt(csvarray(3))

            'What"s displayed when pump is stop
            chkDispSuppress.Checked = ds.GetValue(ds.GetOrdinal("US"))         'Comment="表示抑制有り false,無し true"
            'Display Follower
            chkDispFollower.Checked = ds.GetValue(ds.GetOrdinal("UZ"))         'Comment="表示フォロワ有り false,無し true"

            csvstr = ds.GetValue(ds.GetOrdinal("W9"))
            ' The first six characters of W9 are the pump date as yyMMdd, with "20" prefixed to
            ' the year. Characters 8 to 13 are the battery date, and character 7 is skipped. The
            ' built string converts implicitly to Date.
            dtpPump.Value = "20" & Mid(csvstr, 1, 2) & "/" & Mid(csvstr, 3, 2) & "/" & Mid(csvstr, 5, 2)
            dtpBattery.Value = "20" & Mid(csvstr, 8, 2) & "/" & Mid(csvstr, 10, 2) & "/" & Mid(csvstr, 12, 2)

            'Alarm latching
            chkAlarmLatching.Checked = ds.GetValue(ds.GetOrdinal("AP"))

            '----------
            'NOTICE setting
            '----------

            csvstr = ds.GetValue(ds.GetOrdinal("MR"))                'Comment="Notice items,Typeを検索  true = check on"
            ' MR holds three tab fields: interval, enable flag and limit type. The limit type uses
            ' the same 0/1/2 mapping as SM and BL.
            csvarray = csvstr.Split(Chr(Keys.Tab))
            nudNoticeInterval.Value = CInt(csvarray(0))
            chkNotice.Checked = CInt(csvarray(1))
            'LimitType
            Select Case CInt(csvarray(2))
                Case 0
                    rdoNoticeLimitTypeEnable.Checked = True
                Case 1
                    rdoNoticeLimitTypeDisable.Checked = True
                Case 2
                    rdoNoticeLimitTypeNone.Checked = True
                Case Else
                    rdoNoticeLimitTypeEnable.Checked = True
            End Select

            '喋り ガス名称＋単位＋Id_displayを表示するかどうか
            chkIDDisp.Checked = ds.GetValue(ds.GetOrdinal("XI"))             'Comment="喋りセットアップ ＝Enable(true) or Disable(flase)"

            'ZERO and ID NECESSARY 
            '校正時　 Disable(false) or Enable(true) 
            '自動ゼロ Disable(flase) or Enable(true) 
            'デマンド  Disable(false) or Enable(true) 


            'auto zero
            chkAutoZero.Checked = ds.GetValue(ds.GetOrdinal("SJ"))
            'demand zero
            chkDemanZero.Checked = ds.GetValue(ds.GetOrdinal("SG"))          'Comment="デマンドゼロ機能＝true || false"

            'displayパンプ停止時の濃度表示
            chkDispPumpOff.Checked = ds.GetValue(ds.GetOrdinal("X8"))        'Comment="ポンプ停止時の濃度表示 Display Last Reading at Pump Off"

            'オートレンジ機能
            chkXA.Checked = ds.GetValue(ds.GetOrdinal("XA"))           'Comment="オートレンジ機能 Disable or Enable(デフォルト) 

            'Maintenance Password
            csvstr = ds.GetValue(ds.GetOrdinal("MP"))
            chkMaintePassword.Checked = IIf(Mid(csvstr, 1, 1) = "1", True, False)
            txtMaintePassword.Text = Mid(csvstr, 3, 4)

            'Password Protection
            chkPasswordProtection.Checked = ds.GetValue(ds.GetOrdinal("PG"))

            'leak test
            If CInt(ds.GetValue(ds.GetOrdinal("UO"))) = -1 Then
                pnlLeak.Visible = False
            Else
                pnlLeak.Visible = True
                cmbLeak.SelectedIndex = (ds.GetValue(ds.GetOrdinal("UO")))

                csvstr = ds.GetValue(ds.GetOrdinal("WB"))
                csvarray = csvstr.Split(Chr(Keys.Tab))
                chkLeak.Checked = CInt(csvarray(0))
                dudFs.SelectedIndex = csvarray(1)
                chkLeakBuzzer.Checked = CInt(csvarray(2))
            End If

            'Cal
            i = ds.GetValue(ds.GetOrdinal("UJ"))            'Comment="販売先　0=国内仕向け,1=海外仕向け,2=OEM"
            'Call Enable=true Set To Nonの時
            If i = 0 Or i = 3 Then

                pnlCalInterval.Visible = False
                'False Call Enable(0) , Disable(1), Set Non (2)
                pnlCalRemainder.Visible = False
                'Call Enable(0),while notice or alarm  Set Non(2)
                pnlNotice.Visible = True

                dgvSensor.Columns(11).Visible = True

            Else
                pnlNotice.Visible = False

                'CAL期限
                pnlCalInterval.Visible = True
                'False Call Enable(0) , Disable(1), Set Non (2)
                pnlCalRemainder.Visible = True

                dgvSensor.Columns(11).Visible = False
            End If
            'Spe Number
            txtSPENo.Text = ds.GetValue(ds.GetOrdinal("BS"))

            '販売先
            'COMMENT="販売先"
            'OPTION="0=国内仕向け;1=海外仕向け;2=OEM;3=JG license"
            cmbDestination.Items.Clear()
            cmbDestination.Items.Add("Domestic")
            cmbDestination.Items.Add("Foreign")
            cmbDestination.Items.Add("OEM")
            cmbDestination.Items.Add("JG license")
            cmbDestination.SelectedIndex = i

            'Alarmファンクション
            If CInt(ds.GetValue(ds.GetOrdinal("AM"))) = 1 Then
                rdoA1H.Checked = True
            Else
                rdoTWA.Checked = True
            End If
            chkAlarmFunction.Checked = CInt(ds.GetValue(ds.GetOrdinal("AF")))         'Comment="アラーム機能 true,false Call Unit Immediately At Alarm"

            '赤外線ポート
            chkIrDAAnytime.Checked = CInt(ds.GetValue(ds.GetOrdinal("U7")))          'Comment="赤外線 (IrDA Connection at Anytime)


            'EN = true, CSA = false
            chkEN.Checked = CInt(ds.GetValue(ds.GetOrdinal("EN")))           'Comment="EN = true, CSA = false"

            'HC Table
            'comment="0=LEL,1=ISOBUTANE,2=--,3--,4=-- 高分解能ありorなし 
            m_HcIndex = ds.GetValue(ds.GetOrdinal("LP"))
            'strAPのリスト
            m_HcTableStr = ds.GetValue(ds.GetOrdinal("LPSTR"))

            ' When GY is not 1, the long energy box is cleared and hidden, whatever GT holds. GY
            ' also drives chkLongLifeDisp below.
            If CInt(ds.GetValue(ds.GetOrdinal("GY"))) <> 1 Then
                chkLongEnagy.Checked = False
                chkLongEnagy.Visible = False
            Else
                'long energy   
                chkLongEnagy.Visible = True
                chkLongEnagy.Checked = CInt(ds.GetValue(ds.GetOrdinal("GT")))
            End If

            'Buzzerの設定　high_setting 
            If CInt(ds.GetValue(ds.GetOrdinal("AB"))) = 1 Then
                rdoBuzzerHigh.Checked = True
            Else
                rdoBuzzerLow.Checked = True
            End If

            'Long Life Display (LEL only)
            chkLongLifeDisp.Checked = CInt(ds.GetValue(ds.GetOrdinal("GY")))
            '
            cmbLEL.SelectedIndex = ds.GetValue(ds.GetOrdinal("LJ"))  ''LEL temperature compensation strategy
            'ディスプレイ校正最高濃度表示
            ' Comment="Calibration Result Maximum Value(ppm) = CGAS-CAL * 10"
            chkDispCalMax.Checked = CInt(ds.GetValue(ds.GetOrdinal("PN")))

            'Sterth Mode
            csvstr = ds.GetValue(ds.GetOrdinal("B0"))
            ' Character 1 of B0 is stealth and character 3 is vibration.
            chkStealth.Checked = CInt(Mid(csvstr, 1, 1))
            chkVibration.Checked = CInt(Mid(csvstr, 3, 1))

            'DBを閉じる
            ds.Close()

            '
            'メモ取得　check number of line
            '
            'SQL
            SqlCmd = "SELECT ID, [NOTE], OPERATOR"
            SqlCmd = SqlCmd & " FROM IDS "
            SqlCmd = SqlCmd & " WHERE SERIALNO = " & db.Val2SqlStr(txtHeaderSerialNo.Text)
            SqlCmd = SqlCmd & "  AND MODEL = " & db.Val2SqlStr(txtHeaderModel.Text)
            SqlCmd = SqlCmd & " ORDER BY LOAD_DATE DESC "

            'レコードを取得
            ds = db.SelectSql(SqlCmd)

            ' This takes the memo and operator from the newest IDS row for the same serial number
            ' and model, ordered by LOAD_DATE. A field replaces the value from the first query
            ' only when it is not null.
            If ds.Read() = True Then
                '最新のデバイスを選択しているかどうかわからない?
                If ds.GetValue(1) IsNot System.DBNull.Value Then
                    txtMemo.Text = g_ClsStringHandler.DBNull2NullStr(ds.GetValue(1))
                End If

                If ds.GetValue(2) IsNot System.DBNull.Value Then
                    txtOperator.Text = g_ClsStringHandler.DBNull2NullStr(ds.GetValue(2))
                End If

            End If

            ds.Close()


            '比較のため
            m_OrgMemo = txtMemo.Text

        Catch pEx As Exception

            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, pEx.Message & vbCrLf & pEx.StackTrace)

            'データの更新に失敗しました。
            strMsg = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            If db IsNot Nothing Then
                db.Disconnect()
            End If
        End Try

        '
        m_IsModify = False
        m_IsModifyComment = False

    End Sub

    ''' <summary>
    ''' HCテーブルの名前取り出し
    ''' 
    ''' </summary>
    ''' <param name="HcIdx"></param>
    ''' <remarks></remarks>
    Private Sub HCAlias(ByVal HcIdx As Integer)
        ' Combo index 0 is the placeholder, and LIData entries start at d = 1, so entry d lands at
        ' combo index d and HcIdx can be used directly.
        Dim d As Integer = 1
        Dim res As String
        Dim tb As String = Chr(Keys.Tab)

        Dim gxf As GXForce
        gxf = m_dev

        '-コンボボックスの中身を治掃除する
        cmbHcAlt.Items.Clear()
        cmbHcAlt.Items.Add("---(---)")

        '-ユーザー設定がDBにあるかどうか
        If gxf IsNot Nothing Then
            Do
                ' The loop stops at the "**********" name or after d = 28. That gives at most 28
                ' entries plus the placeholder.
                If gxf.LIData(0, d).Name = "**********" Then
                    Exit Do
                End If

                ' With an i-C4H10 sensor, flagged entries show as the placeholder rather than
                ' being skipped, which keeps the positions aligned with HcIdx.
                If gxf.LP_IsobutaneNO(d) = 1 And dgvSensor.Item("GASNAME", 0).Value = "i-C4H10" Then
                    res = "---(---)"
                Else
                    res = mdlCalibrationStation.g_ClsOther.GasNameAndUnitStr(gxf.LIData(0, d).Name, gxf.LIData(0, d).Unit, _
                     gxf.LIData(0, d).FullScale, gxf.LIData(0, d).Point)
                End If

                cmbHcAlt.Items.Add(res)

                d += 1
                If d = 29 Then
                    Exit Do
                End If
            Loop
            cmbHcAlt.DropDownStyle = ComboBoxStyle.DropDownList
        Else
            '-もしデヴァイス情報がなかったら文字列をとりだす
            cmbHcAlt.DropDownStyle = ComboBoxStyle.DropDown
            cmbHcAlt.Text = m_HcTableStr
        End If

        '-HCのコンボボックスが操作可能かどうか
        If dgvSensor.Item("SensorFullName", 0).Value <> "---(---)" And _
           (dgvSensor.Item("GASNAME", 0).Value = "CH4" Or dgvSensor.Item("GASNAME", 0).Value = "i-C4H10") Then
            cmbHcAlt.Enabled = True
        Else
            cmbHcAlt.Enabled = False
        End If

        ' An out-of-range HcIdx leaves the selection unchanged.
        If cmbHcAlt.Items.Count > HcIdx Then
            cmbHcAlt.SelectedIndex = HcIdx
        End If
    End Sub

    ''' <summary>
    ''' This copies gxf.LP_IsobutaneNO into LP_IsobutaneNo, then splits each line of Sstr on tabs
    ''' and takes field 1. m_dev must not be Nothing.
    ''' </summary>
    Private Sub csv2IsobutaneNOTable(ByVal Sstr As String)
        Dim strArray() As String
        Dim gxf As GXForce
        gxf = m_dev

        Dim d As Integer = 1
        Dim i As Integer
        Dim tb As String = Chr(Keys.Tab)

        Dim buf As String

        For d = 0 To LP_IsobutaneNo.Length - 1
            LP_IsobutaneNo(d) = gxf.LP_IsobutaneNO(d)
        Next d

        d = 1
        Do While InStr(Sstr, vbNewLine)
            i = InStr(Sstr, vbNewLine)
            buf = Mid(Sstr, 1, i - 1)
            strArray = buf.Split(tb)
            LP_IsobutaneNo(d) = strArray(1)

            d += 1

            Sstr = Mid(Sstr, i + 1)
        Loop

    End Sub

#End Region

End Class
