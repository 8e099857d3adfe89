Imports System.Data.OleDb
Imports Microsoft.VisualBasic.DateAndTime
Imports DockingE2.General
Imports Microsoft.VisualBasic.Compatibility

Partial Public Class NineK
    Inherits BaseDevice

    ''' <summary>
    ''' Writes the current sensor values as a new Log_Head row plus one linked SnapShot row. If
    ''' CheckDuplicate finds a matching snapshot header, nothing at all is written; power events, by
    ''' contrast, refresh the existing header.
    ''' </summary>
    Private Sub InsertSnapShot(ByVal logOleDB As General.OleDbCon)
        'set head
        Dim lnSeqNo As Long
        Dim lnRelNo As Long = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadSnapShot)
        If lnRelNo < 0 Then
            Dim lsSql As String = "SELECT MAX(SEQNO)+1"
            lsSql += " FROM Log_Head"
            ' Same numbering as the other inserts: one past the largest Log_Head SeqNo, or 1 when
            ' the table is empty and MAX returns NULL.
            Dim lvScalar As Object = logOleDB.SelectSqlScalar(lsSql)
            If lvScalar Is DBNull.Value Then
                lnRelNo = 1
            Else
                lnRelNo = CType(lvScalar, Long)
            End If
            ' Model is the last column here and A1H is absent. The values therefore end with a
            ' fixed model literal after the gas block, instead of the Model property used for
            ' power events.
            lsSql = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,"
            lsSql += "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            lsSql += "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            lsSql += "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            lsSql += "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            lsSql += "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            lsSql += "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
            lsSql += "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,"
            lsSql += "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third,"
            lsSql += "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
            lsSql += "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit,"
            lsSql += "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,Gas4Third,"
            lsSql += "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
            lsSql += "Gas5Name,Gas5Full,Gas5Desit,Gas5Enable,Gas5Point,Gas5Unit,"
            lsSql += "Gas5Max,Gas5Avr,Gas5Min,Gas5MaxDate,Gas5MinDate,Gas5Warning,Gas5Alarm,Gas5Stel,Gas5Twa,Gas5Ratio,Gas5Third,"
            lsSql += "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
            lsSql += "Gas6Name,Gas6Full,Gas6Desit,Gas6Enable,Gas6Point,Gas6Unit,"
            lsSql += "Gas6Max,Gas6Avr,Gas6Min,Gas6MaxDate,Gas6MinDate,Gas6Warning,Gas6Alarm,Gas6Stel,Gas6Twa,Gas6Ratio,Gas6Third,"
            lsSql += "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit,"
            lsSql += "Model) Values ("
            lsSql += lnRelNo & ","
            ' Header fields come from GasBase, and an empty name or FolderID is written as a
            ' single space rather than an empty string.
            lsSql = lsSql & "'" & IIf(Len(GasBase.Names) > 0, Replace(GasBase.Names, "'", "''"), " ") & "',"
            lsSql = lsSql & "#" & Format(GasBase.Dates, mdlCalibrationStation.LocaleDateFormat) & "#,"
            lsSql = lsSql & "#" & Format(GasBase.Last, mdlCalibrationStation.LocaleDateFormat) & "#,"
            lsSql = lsSql & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            lsSql = lsSql & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            lsSql = lsSql & "'" & g_ClsOther.ChkNullsQuotes(GasBase.SerialNo, 20) & "',"
            lsSql = lsSql & 11 & ","
            lsSql = lsSql & "'" & RomNumber.Read & "',"
            lsSql = lsSql & GasBase.Interval & ","
            lsSql = lsSql & GasBase.Sampling & ","
            lsSql = lsSql & "'" & IIf(Len(GasBase.FolderID) > 0, Replace(GasBase.FolderID, "'", "''"), " ") & "',"
            lsSql = lsSql & GasBase.Dcount & ","
            lsSql = lsSql & GasBase.LunchBreak & ","
            lsSql = lsSql & GasBase.LEL_lo & ","
            lsSql = lsSql & GasBase.LEL_hi & ","
            lsSql = lsSql & GasBase.ppm_lo & ","
            lsSql = lsSql & GasBase.ppm_hi & ","
            lsSql = lsSql & GasBase.vol_lo & ","
            lsSql = lsSql & GasBase.vol_hi & ","
            ' Each gas adds 21 values in column order and always ends with a comma, because the
            ' model value follows the last gas. The list matches the six named gases only when
            ' SensorCount is 6.
            For ch As Integer = 0 To SensorCount - 1
                lsSql = lsSql & "'" & IIf(Len(GasLists(ch).Names) > 0, Replace(GasLists(ch).Names, "'", "''"), " ") & "','"
                lsSql = lsSql & GasLists(ch).FullScale & "','"
                lsSql = lsSql & GasLists(ch).Digit & "',"
                lsSql = lsSql & IIf(GasLists(ch).Enabled, "True", "False") & ","

                lsSql = lsSql & GasLists(ch).Points & ",'"
                lsSql = lsSql & IIf(Len(GasLists(ch).Units) > 0, Replace(GasLists(ch).Units, "'", "''"), " ") & "',"

                lsSql = lsSql & "'" & GasLists(ch).Max & "','" & GasLists(ch).Avr & "','" & GasLists(ch).Min & "',"
                lsSql = lsSql & "#" & Format(GasLists(ch).MaxDate, mdlCalibrationStation.LocaleDateFormat) & "#,"
                lsSql = lsSql & "#" & Format(GasLists(ch).MinDate, mdlCalibrationStation.LocaleDateFormat) & "#,'"
                lsSql = lsSql & GasLists(ch).Warning & "','" & GasLists(ch).Alarm & "','"
                lsSql = lsSql & GasLists(ch).Stel & "','" & GasLists(ch).Twa & "',"
                lsSql = lsSql & GasLists(ch).Ratio & ",'" & GasLists(ch).AlarmH & "',"
                lsSql = lsSql & GasLists(ch).IR_Hi_FullScale & "," & GasLists(ch).IR_Hi_Chg & "," & GasLists(ch).IR_Hi_Point & ",'" & Replace(GasLists(ch).IR_Hi_Unit, "'", "''") & "'"

                lsSql = lsSql & ","
            Next
            lsSql = lsSql & "'GX-6100');"
            logOleDB.ExecuteSql(lsSql)

            'INSERT SNAPSHOT
            lsSql = "SELECT MAX(SEQNO)+1"
            lsSql += " FROM SnapShot"
            ' SnapShot rows are numbered independently of Log_Head and also start at 1 on an empty
            ' table.
            lvScalar = logOleDB.SelectSqlScalar(lsSql)
            If lvScalar Is DBNull.Value Then
                lnSeqNo = 1
            Else
                lnSeqNo = CType(lvScalar, Long)
            End If
            lsSql = "Insert Into SnapShot (SeqNo,"
            lsSql += "RelNo ,UserID ,StationID, SerialNo ,WriteDates ,Dates ,"
            lsSql += "Gas1Name,Gas1Full,Gas1Desit,Gas1Point,Gas1Unit,Gas1Enable,Gas1val,Gas1sts,"
            lsSql += "Gas2Name,Gas2Full,Gas2Desit,Gas2Point,Gas2Unit,Gas2Enable,Gas2val,Gas2sts,"
            lsSql += "Gas3Name,Gas3Full,Gas3Desit,Gas3Point,Gas3Unit,Gas3Enable,Gas3val,Gas3sts,"
            lsSql += "Gas4Name,Gas4Full,Gas4Desit,Gas4Point,Gas4Unit,Gas4Enable,Gas4val,Gas4sts,"
            lsSql += "Gas5Name,Gas5Full,Gas5Desit,Gas5Point,Gas5Unit,Gas5Enable,Gas5val,Gas5sts,"
            lsSql += "Gas6Name,Gas6Full,Gas6Desit,Gas6Point,Gas6Unit,Gas6Enable,Gas6val,Gas6sts) values ("
            ' RelNo is the header SeqNo just inserted, which is how the snapshot row is tied to
            ' its header.
            lsSql &= lnSeqNo & "," & lnRelNo & ","
            lsSql = lsSql & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            lsSql = lsSql & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            lsSql = lsSql & "'" & g_ClsOther.ChkNullsQuotes(GasBase.SerialNo, 16) & "',"
            ' WriteDates records when the PC stored the row, while Dates keeps the header date
            ' taken from GasBase.
            lsSql = lsSql & "#" & Format(Now, mdlCalibrationStation.LocaleDateFormat) & "#,"
            lsSql = lsSql & "#" & Format(GasBase.Dates, mdlCalibrationStation.LocaleDateFormat) & "#,"
            ' Eight values per gas: the reading and status come from GasDatasSnap at the same
            ' channel index as the settings taken from GasLists. The enable flag goes in as the
            ' unquoted word True or False, and the last gas closes the statement.
            For ch As Integer = 0 To SensorCount - 1
                lsSql = lsSql & "'" & IIf(Len(GasLists(ch).Names) > 0, Replace(GasLists(ch).Names, "'", "''"), " ") & "',"
                lsSql = lsSql & "'" & GasLists(ch).FullScale & "',"
                lsSql = lsSql & "'" & GasLists(ch).Digit & "',"
                lsSql = lsSql & GasLists(ch).Points & "," & "'"
                lsSql = lsSql & IIf(Len(GasLists(ch).Units) > 0, Replace(GasLists(ch).Units, "'", "''"), " ") & "',"
                lsSql = lsSql & IIf(GasLists(ch).Enabled, "True", "False") & ","
                lsSql = lsSql & "'" & GasDatasSnap(ch).Values & "',"

                lsSql = lsSql & GasDatasSnap(ch).Events & IIf(ch = SensorCount - 1, ");", ",")
            Next
            logOleDB.ExecuteSql(lsSql)
        End If
    End Sub
End Class
