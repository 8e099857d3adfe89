' Writes one device snapshot into the log database as a header row in Log_Head and a linked row in
' SnapShot, and skips both when CheckDuplicate reports an existing header. New sequence numbers
' come from MAX(SEQNO)+1 in each table. The header row takes instrument-wide settings from GasBase
' and per-sensor configuration from GasLists. The snapshot row repeats the per-sensor
' configuration and adds readings from GasDatasSnap, read at the same index. Both statements are
' built as literal SQL text, and the header must be inserted first because its SeqNo becomes the
' snapshot's RelNo.
Imports System
Imports System.IO.Ports
Imports DockingE2.Mathematics
Imports DockingE2.ErrorLogging
Imports DockingE2.General

Partial Public Class EAGLE3
    Inherits BaseDevice

#Region "Local Variables"
#End Region

#Region "Helper Functions"

    Private Sub InsertSnapShot(ByVal logOleDB As OleDbCon)

        Dim iPos1 As Integer
        Dim iHeadID As Long
        Dim lngMaxSeqNo As Long
        Dim sSql As String
        ' A negative result means no matching header exists; any other value leaves both tables
        ' untouched.
        iHeadID = CheckDuplicate(logOleDB, mdlCalibrationStation.HeaderTypeEnums.enumHeadSnapShot)

        'Insert a new record if not duplicate
        If iHeadID < 0 Then
            'Get the last seqno from the database if exist
            sSql = "SELECT MAX(SEQNO)+1"
            sSql = sSql & " FROM Log_Head"

            Dim vTmpVal1 As Object = logOleDB.SelectSqlScalar(sSql)
            ' MAX over an empty table returns NULL, so the first header gets 1. Otherwise the +1
            ' is done in SQL, so a highest SeqNo of 41 yields 42.
            If vTmpVal1 Is DBNull.Value Then
                iHeadID = 1
            Else
                iHeadID = CType(vTmpVal1, Long)
            End If

            ' The column list names six fixed gas groups. The loop below must emit values in this
            ' exact order, or the insert fails or shifts columns.
            sSql = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,"
            sSql = sSql & "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            sSql = sSql & "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            sSql = sSql & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            sSql = sSql & "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            sSql = sSql & "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            sSql = sSql & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
            sSql = sSql & "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,"
            sSql = sSql & "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third,"
            sSql = sSql & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
            sSql = sSql & "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit,"
            sSql = sSql & "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,Gas4Third,"
            sSql = sSql & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
            sSql = sSql & "Gas5Name,Gas5Full,Gas5Desit,Gas5Enable,Gas5Point,Gas5Unit,"
            sSql = sSql & "Gas5Max,Gas5Avr,Gas5Min,Gas5MaxDate,Gas5MinDate,Gas5Warning,Gas5Alarm,Gas5Stel,Gas5Twa,Gas5Ratio,Gas5Third,"
            sSql = sSql & "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
            sSql = sSql & "Gas6Name,Gas6Full,Gas6Desit,Gas6Enable,Gas6Point,Gas6Unit,"
            sSql = sSql & "Gas6Max,Gas6Avr,Gas6Min,Gas6MaxDate,Gas6MinDate,Gas6Warning,Gas6Alarm,Gas6Stel,Gas6Twa,Gas6Ratio,Gas6Third,"
            sSql = sSql & "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit,"
            sSql = sSql & "Model) Values ("
            ' iHeadID is written as this row's SeqNo and is reused as RelNo in the SnapShot insert
            ' below.
            sSql = sSql & iHeadID & ","
            ' An empty name is stored as a single space. Apostrophes are doubled, so O'Brien is
            ' written as 'O''Brien'.
            sSql = sSql & "'" & IIf(Len(GasBase.Names) > 0, Replace(GasBase.Names, "'", "''"), " ") & "',"


            ' Dates are written between # delimiters in the LocaleDateFormat layout, so the
            ' database must parse that layout.
            sSql = sSql & "#" & Format(GasBase.Dates, mdlCalibrationStation.LocaleDateFormat) & "#,"
            sSql = sSql & "#" & Format(GasBase.Last, mdlCalibrationStation.LocaleDateFormat) & "#,"
            ' Each identifier passes through ChkNullsQuotes with a per-column length argument
            ' before it is wrapped in quotes.
            sSql = sSql & "'" & mdlCalibrationStation.g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            sSql = sSql & "'" & mdlCalibrationStation.g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            sSql = sSql & "'" & mdlCalibrationStation.g_ClsOther.ChkNullsQuotes(GasBase.SerialNo, 20) & "',"

            'Use the exact device type instead of a default one. This
            'is required for Lion PPM and new Delta Trak software to recognize which device type we
            'are connecting to when downloading files.
            sSql = sSql & 11 & ","

            ' The ROM number is written as quoted text, not as a number.
            sSql = sSql & "'" & RomNumber.Read & "',"
            ' Numeric settings are appended unquoted, so their default string form becomes the SQL
            ' literal.
            sSql = sSql & GasBase.Interval & ","
            sSql = sSql & GasBase.Sampling & ","
            sSql = sSql & "'" & IIf(Len(GasBase.FolderID) > 0, Replace(GasBase.FolderID, "'", "''"), " ") & "',"
            sSql = sSql & GasBase.Dcount & ","
            sSql = sSql & GasBase.LunchBreak & ","
            sSql = sSql & GasBase.LEL_lo & ","
            sSql = sSql & GasBase.LEL_hi & ","
            sSql = sSql & GasBase.ppm_lo & ","
            sSql = sSql & GasBase.ppm_hi & ","
            sSql = sSql & GasBase.vol_lo & ","
            sSql = sSql & GasBase.vol_hi & ","

            ' This runs SensorCount (6) times, one per gas group listed above.
            For iPos1 = 0 To SensorCount - 1
                ' Each pass appends one gas group in Log_Head column order, starting with name,
                ' full scale, digits and enable. FullScale and Digit are quoted text, while
                ' Enabled becomes a bare True or False keyword.
                sSql = sSql & "'" & IIf(Len(GasLists(iPos1).Names) > 0, Replace(GasLists(iPos1).Names, "'", "''"), " ") & "','" & _
                              SqlText(GasLists(iPos1).FullScale) & "','" & _
                              SqlText(GasLists(iPos1).Digit) & "'," & _
                              IIf(GasLists(iPos1).Enabled, "True", "False") & ","



                ' Points is unquoted. Units follow the same empty-to-space and quote-doubling rule
                ' as names.
                sSql = sSql & GasLists(iPos1).Points & ",'" & _
                              IIf(Len(GasLists(iPos1).Units) > 0, Replace(GasLists(iPos1).Units, "'", "''"), " ") & "',"


                sSql = sSql & "'" & SqlText(GasLists(iPos1).Max) & "','" & _
                              SqlText(GasLists(iPos1).Avr) & "','" & _
                              SqlText(GasLists(iPos1).Min) & "',"

                'Dates during Auto (Span) Sensor Test
                sSql = sSql & "#" & Format(GasLists(iPos1).MaxDate, mdlCalibrationStation.LocaleDateFormat) & "#,#" & Format(GasLists(iPos1).MinDate, mdlCalibrationStation.LocaleDateFormat) & "#,'"

                ' Ratio is an unquoted number, and AlarmH fills the Gas#Third column.
                sSql = sSql & SqlText(GasLists(iPos1).Warning) & "','" & _
                              SqlText(GasLists(iPos1).Alarm) & "','" & _
                              SqlText(GasLists(iPos1).Stel) & "','" & _
                              SqlText(GasLists(iPos1).Twa) & "'," & _
                              GasLists(iPos1).Ratio & ",'" & _
                              SqlText(GasLists(iPos1).AlarmH) & "',"

                ' The IR-high values are unquoted numbers. The unit has its apostrophes doubled,
                ' but unlike names an empty unit stays an empty string.
                sSql = sSql & GasLists(iPos1).IR_Hi_FullScale & "," & GasLists(iPos1).IR_Hi_Chg & "," & GasLists(iPos1).IR_Hi_Point & ",'" & Replace(GasLists(iPos1).IR_Hi_Unit, "'", "''") & "'"
                ' Every group, including the last, ends with a comma because the Model value
                ' follows the loop.
                sSql = sSql & ","

            Next iPos1
            ' The Model literal closes the value list and the statement.
            sSql = sSql & "'GX-6100');"
            ' The header must be stored before the SnapShot insert, which refers to it through
            ' RelNo.
            logOleDB.ExecuteSql(sSql)

            'Get the last seqno from the database if exist
            sSql = "SELECT MAX(SEQNO)+1"
            ' SnapShot keeps its own sequence, with the same rule that NULL becomes 1.
            sSql = sSql & " FROM SnapShot"

            Dim vTmpVal2 As Object = logOleDB.SelectSqlScalar(sSql)
            If vTmpVal2 Is DBNull.Value Then
                lngMaxSeqNo = 1
            Else
                lngMaxSeqNo = CType(vTmpVal2, Long)
            End If

            ' Each gas group here puts Enable after Unit and then adds val and sts, so the loop
            ' below appends values in this order, not in the Log_Head order.
            sSql = "Insert Into SnapShot ("
            sSql = sSql & "SeqNo,"
            sSql = sSql & "RelNo ,"
            sSql = sSql & "UserID ,"
            sSql = sSql & "StationID, "
            sSql = sSql & "SerialNo ,"
            sSql = sSql & "WriteDates ,"
            sSql = sSql & "Dates ,"

            sSql = sSql & "Gas1Name,Gas1Full,Gas1Desit,Gas1Point,Gas1Unit,Gas1Enable,Gas1val,Gas1sts,"
            sSql = sSql & "Gas2Name,Gas2Full,Gas2Desit,Gas2Point,Gas2Unit,Gas2Enable,Gas2val,Gas2sts,"
            sSql = sSql & "Gas3Name,Gas3Full,Gas3Desit,Gas3Point,Gas3Unit,Gas3Enable,Gas3val,Gas3sts,"
            sSql = sSql & "Gas4Name,Gas4Full,Gas4Desit,Gas4Point,Gas4Unit,Gas4Enable,Gas4val,Gas4sts,"
            sSql = sSql & "Gas5Name,Gas5Full,Gas5Desit,Gas5Point,Gas5Unit,Gas5Enable,Gas5val,Gas5sts,"
            sSql = sSql & "Gas6Name,Gas6Full,Gas6Desit,Gas6Point,Gas6Unit,Gas6Enable,Gas6val,Gas6sts) values ("
            sSql = sSql & lngMaxSeqNo & ","
            sSql = sSql & iHeadID & ","

            sSql = sSql & "'" & mdlCalibrationStation.g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            sSql = sSql & "'" & mdlCalibrationStation.g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            sSql = sSql & "'" & mdlCalibrationStation.g_ClsOther.ChkNullsQuotes(GasBase.SerialNo, 16) & "',"
            ' WriteDates records the moment of insertion, while Dates copies the instrument date
            ' also stored in the header.
            sSql = sSql & "#" & Format(Now, mdlCalibrationStation.LocaleDateFormat) & "#,"
            sSql = sSql & "#" & Format(GasBase.Dates, mdlCalibrationStation.LocaleDateFormat) & "#,"

            For iPos1 = 0 To SensorCount - 1
                sSql = sSql & "'" & IIf(Len(GasLists(iPos1).Names) > 0, Replace(GasLists(iPos1).Names, "'", "''"), " ") & "',"
                sSql = sSql & "'" & SqlText(GasLists(iPos1).FullScale) & "',"
                sSql = sSql & "'" & SqlText(GasLists(iPos1).Digit) & "',"
                sSql = sSql & GasLists(iPos1).Points & ",'"
                sSql = sSql & IIf(Len(GasLists(iPos1).Units) > 0, Replace(GasLists(iPos1).Units, "'", "''"), " ") & "',"
                ' Enable is written after units here to match the SnapShot column list.
                sSql = sSql & IIf(GasLists(iPos1).Enabled, "True", "False") & ","
                ' GasDatasSnap is read by the same index as GasLists, so it needs at least
                ' SensorCount entries.
                sSql = sSql & "'" & SqlText(GasDatasSnap(iPos1).Values) & "',"

                ' Events goes unquoted into Gas#sts. The last pass closes with ");" instead of a
                ' comma, so the value count matches the six groups named above only when
                ' SensorCount equals six.
                sSql = sSql & GasDatasSnap(iPos1).Events & IIf(iPos1 = SensorCount - 1, ");", ",")
            Next iPos1
            ' Runs only after the header insert has returned, inside the same duplicate check, so
            ' a duplicate header never gets a new snapshot row.
            logOleDB.ExecuteSql(sSql)
        End If
    End Sub

#End Region


End Class
