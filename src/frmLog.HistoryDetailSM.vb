' Loads one stored sensor-calibration result into the detail header control when a history node
' and list row are selected. The tree path decides which of the two log kinds is shown, and that
' choice drives header flags, column captions and which readings fill the sensor list. A single
' row is read from SDMRESULT by the list row's sequence number. A second query on the same
' connection then finds the alarm and buzzer judgement for the same serial number and time. The
' list view is kept in update mode while it is rebuilt, and the connection is closed in every
' path.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports DockingE2.General

Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

#Region " 변수 "

#End Region

#Region " 프로퍼티 "

#End Region

#Region " 함수 "

    '------------------
    '   상세 이력 
    '------------------
    Private Sub RefreshHistoryDetail_SM()
        Dim sDetail As String

        Dim bIsFound As Boolean = False
        Dim strLogPath As String = tvwHistory.SelectedNode.FullPath
        Dim strJudge As String = lvwHistory.SelectedItems(0).SubItems(06).Text

        ' With rdbType checked the log kind is the second-to-last path segment, otherwise the last
        ' one; for "A\B\C", InStrRev gives 4, Substring(0,3) leaves "A\B" and Mid after position 2
        ' yields "B", while the unchecked case yields Substring(4) = "C".
        If rdbType.Checked Then
            sDetail = strLogPath.Substring(0, InStrRev(strLogPath, "\") - 1)
            sDetail = Mid(sDetail, InStrRev(sDetail, "\") + 1)
        Else
            sDetail = strLogPath.Substring(InStrRev(strLogPath, "\"))
        End If

        lhdHeader.pnlOperator.Visible = False
        lhdHeader.pnlHistoryDetailTrend.Visible = False
        lhdHeader.pnlPrint.Visible = True

        ' Neither branch matching leaves LogType and the certificate button as they were.
        If sDetail = g_ClsAppMessage.GetMessage("String063") Then
            lhdHeader.LogType = 0
            lhdHeader.btnCertificate.Visible = True
            ' This judgement from list column 6 is replaced below by the JUDGE value read from the
            ' database.
            lhdHeader.GeneralJudge = strJudge

        ElseIf sDetail = g_ClsAppMessage.GetMessage("String064") Then
            lhdHeader.LogType = 1
            lhdHeader.btnCertificate.Visible = False

        End If

        lhdHeader.txtMemo.Visible = False
        lhdHeader.lvwSensor.Visible = True
        lhdHeader.btnCertificate.Enabled = True

        lhdHeader.lblDateTime.Text = g_ClsAppMessage.GetMessage("String108")

        ' The same column index that supplies the sequence number is also used as the per-gas
        ' column stride in the loop below.
        Dim seqNo As Integer = lvwHistory.SelectedItems(0).SubItems(LVM_HISTORY_ID_COL).Text
        Dim Component As String = lvwHistory.SelectedItems(0).SubItems(1).Text
        Dim dtTEMP As Date = CDateFinland(lvwHistory.SelectedItems(0).SubItems(5).Text, False)
        Dim sModel As String = Trim(lvwHistory.SelectedItems(0).SubItems(4).Text)

        Dim oleDbConn As OleDbCon = Nothing
        Dim bUpdating As Boolean = False
        Try
            oleDbConn = New OleDbCon(g_Setting.DataLocation, "YOUR_DB_PASSWORD", 1000, 10)

            '--------------------------------------------
            '   lvwHistory 값 가져온후 lvwSensor에 출력
            '--------------------------------------------

            Dim sSql As String = "SELECT "

            sSql += "SERIALNO,"
            sSql += "STATIONID,"
            sSql += "USERID,"
            sSql += "TIMEDATE,"
            sSql += "ITEM,"
            sSql += "JUDGE,"
            sSql += "SENSOR_CNT,"
            sSql += "TEMPERATURE,"
            sSql += "HUMIDITY,"

            ' Seven gas blocks of eleven columns follow the nine header fields, so the query
            ' returns 86 columns and the first gas block starts at ordinal 9.
            Dim seq As Integer = 7
            Dim nSTAT_ID_COL As Integer = LVM_HISTORY_ID_COL

            For nGas As Integer = 1 To seq
                sSql += "GAS" & nGas & "NAME,"
                sSql += "GAS" & nGas & "FULL,"
                sSql += "GAS" & nGas & "POINT,"
                sSql += "GAS" & nGas & "UNIT,"
                sSql += "GAS" & nGas & "APPLIED,"
                sSql += "GAS" & nGas & "POINT4,"
                sSql += "GAS" & nGas & "UNIT4,"
                sSql += "GAS" & nGas & "BEFORE,"
                sSql += "GAS" & nGas & "AFTER,"
                sSql += "GAS" & nGas & "ENABLE,"
                ' The last JUDGE column gets no trailing comma so the column list ends cleanly
                ' before FROM.
                sSql += "GAS" & nGas & "JUDGE" & IIf(nGas = seq, "", ",")
            Next

            sSql += " FROM SDMRESULT"
            sSql += " WHERE SEQNO = " & seqNo

            Dim oData As OleDbDataReader = oleDbConn.SelectSql(sSql)
            ' Only the first returned row is used.
            oData.Read()


            lhdHeader.Model = sModel
            lhdHeader.SdmUsb = -1

            Me.m_LogType = CStr(oData.GetValue(04))
            lhdHeader.txtSerialNo.Text = Trim(CStr(oData.GetValue(00)))
            lhdHeader.txtStationID.Text = Trim(CStr(oData.GetValue(01)))
            lhdHeader.txtUserID.Text = Trim(CStr(oData.GetValue(02)))
            lhdHeader.txtDateTime.Text = Trim(CStr(oData.GetValue(03)))
            lhdHeader.CalDate = CDateFinland(oData.GetValue(03), False)
            lhdHeader.GeneralJudge = CStr(oData.GetValue(05))


            Dim nCHEM_CNT As Integer = CInt(oData.GetValue(6)) '센서개수
            Dim nSTEP_CNT As Integer = 4 '출력에 사용될 항목개수

            ' Temperature and humidity are stored scaled by 100, so a stored 2350 is shown as
            ' 23.5.
            lhdHeader.Temperature = CStr(oData.GetValue(oData.GetOrdinal("TEMPERATURE")) / 100)
            lhdHeader.Humidity = CStr(oData.GetValue(oData.GetOrdinal("HUMIDITY")) / 100)

            lhdHeader.lvwSensor.BeginUpdate()
            ' The flag lets the Catch block call EndUpdate if a failure happens while the list is
            ' being rebuilt.
            bUpdating = True
            lhdHeader.lvwSensor.Clear()


            If sDetail = g_ClsAppMessage.GetMessage("String063") Then
                ' Starting widths are a quarter of the header width with a small margin; they are
                ' recomputed from the list's client area after filling.
                Dim nColWidth As Short = CShort(lhdHeader.Width / 4.05)
                lhdHeader.lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String091"), CInt(nColWidth), HorizontalAlignment.Left)
                lhdHeader.lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String092"), CInt(nColWidth), HorizontalAlignment.Center)
                lhdHeader.lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String093"), CInt(nColWidth), HorizontalAlignment.Center)
                lhdHeader.lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String098"), CInt(nColWidth), HorizontalAlignment.Center)

                lhdHeader.RELNO = -1
                lhdHeader.SEQNO = seqNo
            Else
                Dim nColWidth As Short = CShort(lhdHeader.Width / 4.05)
                lhdHeader.lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String101"), CInt(nColWidth), HorizontalAlignment.Left)
                lhdHeader.lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String103"), CInt(nColWidth), HorizontalAlignment.Center)
                lhdHeader.lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String104"), CInt(nColWidth), HorizontalAlignment.Center)
                lhdHeader.lvwSensor.Columns.Add(g_ClsAppMessage.GetMessage("String105"), CInt(nColWidth), HorizontalAlignment.Center)

            End If

            ' Offsets from a gas block start follow the select order: 0 NAME, 1 FULL, 2 POINT, 3
            ' UNIT, 4 APPLIED, 5 POINT4, 6 UNIT4, 7 BEFORE, 8 AFTER, 9 ENABLE, 10 JUDGE.
            Dim STEP_COL As Integer = 9

            Dim nJdx As Integer, nIdx As Integer, nCol As Integer
            Dim strTemp As String

            ' SENSOR_CNT sets how many gas blocks are read; a zero count adds no rows.
            For idx As Integer = 0 To nCHEM_CNT - 1
                ' A gas whose ENABLE column is zero is skipped; for idx 0 this reads ordinal 18,
                ' which is GAS1ENABLE.
                If oData.GetValue(STEP_COL + 9 + idx * nSTAT_ID_COL) = 0 Then
                Else
                    nCol = STEP_COL + idx * nSTAT_ID_COL

                    nIdx = STEP_COL + 1 + idx * nSTAT_ID_COL
                    nJdx = STEP_COL + 2 + idx * nSTAT_ID_COL

                    Dim iIdx5 As Integer = STEP_COL + 3 + idx * nSTAT_ID_COL
                    Dim iIdxAfter As Integer = STEP_COL + 4 + idx * nSTAT_ID_COL

                    Dim iIdx6 As Integer = STEP_COL + 5 + idx * nSTAT_ID_COL
                    Dim nKdx As Integer = STEP_COL + 6 + idx * nSTAT_ID_COL
                    Dim nMdx As Integer = STEP_COL + 7 + idx * nSTAT_ID_COL

                    Dim nBefore As Integer = STEP_COL + 8 + idx * nSTAT_ID_COL

                    Dim iGasUnitAfter As Integer = STEP_COL + 10 + idx * nSTAT_ID_COL

                    ' The row caption is the gas name followed by the full-scale value, formatted
                    ' by its POINT setting, and its unit, in parentheses.
                    Dim LvwChem As ListViewItem = lhdHeader.lvwSensor.Items.Add(oData.GetValue(nCol) & "(" & Format(oData.GetValue(nIdx), g_ClsOther.GasValueFormat(oData.GetValue(nJdx))) & oData.GetValue(iIdx5) & ")")
                    If sDetail = g_ClsAppMessage.GetMessage("String063") Then
                        ' For this log kind the before and after readings are shown; a value that
                        ' is not numeric is shown as stored, a numeric one is formatted with
                        ' POINT4 and suffixed with UNIT4.
                        If IsNumericComma(oData.GetValue(nMdx)) = False Then
                            LvwChem.SubItems.Add(oData.GetValue(nMdx))
                        Else
                            strTemp = Format(CSngComma(oData.GetValue(nMdx)), g_ClsOther.GasValueFormat(oData.GetValue(iIdx6))) + " " & oData.GetValue(nKdx)
                            LvwChem.SubItems.Add(strTemp)
                        End If

                        If IsNumericComma(oData.GetValue(nBefore)) = False Then
                            LvwChem.SubItems.Add(oData.GetValue(nBefore))
                        Else
                            strTemp = Format(CSngComma(oData.GetValue(nBefore)), g_ClsOther.GasValueFormat(oData.GetValue(iIdx6))) + " " & oData.GetValue(nKdx)
                            LvwChem.SubItems.Add(strTemp)
                        End If
                    Else
                        If IsNumericComma(oData.GetValue(nBefore)) = False Then
                            LvwChem.SubItems.Add(oData.GetValue(nBefore))
                        Else
                            strTemp = Format(CSngComma(oData.GetValue(nBefore)), g_ClsOther.GasValueFormat(oData.GetValue(iIdx6))) + " " & oData.GetValue(nKdx)
                            LvwChem.SubItems.Add(strTemp)
                        End If

                        ' For the other log kind the after reading and the applied value are
                        ' shown, and the applied value is always passed through the numeric
                        ' conversion.
                        strTemp = Format(CSngComma(oData.GetValue(iIdxAfter)), g_ClsOther.GasValueFormat(oData.GetValue(iIdx6))) + " " & oData.GetValue(nKdx)
                        LvwChem.SubItems.Add(strTemp)
                    End If
                    ' Every added row ends with the gas's JUDGE column.
                    LvwChem.SubItems.Add(oData.GetValue(iGasUnitAfter))
                End If

            Next idx

            Dim str11 As String, sSql11 As String
            Dim sCalDate As Date

            str11 = lhdHeader.txtSerialNo.Text
            sCalDate = lhdHeader.CalDate
            ' The alarm and buzzer results live in a separate ITEM = 2 row with the same serial
            ' number and time, read from its GAS1JUDGE and GAS2JUDGE columns; quotes in the serial
            ' are doubled and the date is written as a #-delimited literal.
            sSql11 = " SELECT GAS1JUDGE AS LED, GAS2JUDGE AS BUZZER FROM SDMRESULT WHERE SERIALNO = '" & Replace(str11, "'", "''") & "' AND TIMEDATE = #" & Format(CDateFinland(sCalDate, True), LocaleDateFormat) & "# AND ITEM = 2 "

            Dim rdCal As OleDbDataReader = oleDbConn.SelectSql(sSql11)

            If rdCal.Read() Then
                lhdHeader.AlarmJudge = rdCal.GetValue(0)
                lhdHeader.BuzzerJudge = rdCal.GetValue(1)
            Else
                ' Without a matching row both judgements show a row of asterisks.
                lhdHeader.AlarmJudge = "*****"
                lhdHeader.BuzzerJudge = "*****"
            End If
            rdCal.Close()

            lhdHeader.lvwSensor.EndUpdate()
            bUpdating = False
            oData.Close()
            lhdHeader.btnPrint.Enabled = True

            Dim ViewSize As System.Drawing.Size = lhdHeader.lvwSensor.ClientSize
            ' The client width is split evenly over four columns; a client width of 800 gives 200
            ' each.
            Dim w As Integer = ViewSize.Width \ nSTEP_CNT

            For nJdx = 0 To lhdHeader.lvwSensor.Columns.Count - 1
                lhdHeader.lvwSensor.Columns(nJdx).Width = w
            Next nJdx

        Catch ex As Exception
            ' Ends the list view update only if BeginUpdate had run, so a failure keeps the list
            ' usable.
            If bUpdating Then
                lhdHeader.lvwSensor.EndUpdate()
            End If
            MsgBox(ex.StackTrace)
        Finally
            ' The connection is closed whether loading succeeded or failed.
            If oleDbConn IsNot Nothing Then
                oleDbConn.Disconnect()
            End If
        End Try

    End Sub

#End Region

End Class
