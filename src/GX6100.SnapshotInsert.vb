' Records one GX-6100 snapshot as two linked rows: a Log_Head header row built from GasBase and
' each GasLists entry, then a SnapShot row holding each sensor's current reading from
' GasDatasSnap. Both inserts run only when CheckDuplicate returns a negative number. Each table's
' next SeqNo is taken as MAX(SEQNO)+1, and the header's number is reused as the snapshot's RelNo,
' so the header statement is built and executed first. SQL text is assembled by concatenation,
' with string values in single quotes and dates in # delimiters.
Option Strict Off
Option Explicit On

Imports DockingE2.mdlCalibrationStation
Partial Public Class GX6100
    Inherits BaseDevice
#Region "Object Struct"

#End Region
    Private Sub InsertSnapShot(ByVal logOleDB As General.OleDbCon)
        Dim maxSeq As Long = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadSnapShot)
        ' A non-negative result skips both inserts; on the negative path maxSeq is overwritten
        ' below with the new header number.
        If maxSeq < 0 Then
            'Log Head
            Dim sSQL As String = "SELECT MAX(SEQNO)+1"
            sSQL &= " FROM Log_Head"
            Dim logValue As Object = logOleDB.SelectSqlScalar(sSQL)
            ' MAX over an empty table gives NULL, and NULL+1 stays NULL, so the first header gets
            ' 1; with a highest SEQNO of 41 the scalar returns 42.
            If logValue Is DBNull.Value Then
                maxSeq = 1
            Else
                maxSeq = CLng(logValue)
            End If
            ' Column order here must match the order of the appended values one for one; each gas
            ' group has 21 columns, in the same order the loop writes them.
            sSQL = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,"

            sSQL &= "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit,"
            sSQL &= "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third,"
            sSQL &= "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            sSQL &= "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            sSQL &= "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third,"
            sSQL &= "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
            sSQL &= "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,"
            sSQL &= "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third,"
            sSQL &= "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
            sSQL &= "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit,"
            sSQL &= "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,Gas4Third,"
            sSQL &= "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
            sSQL &= "Gas5Name,Gas5Full,Gas5Desit,Gas5Enable,Gas5Point,Gas5Unit,"
            sSQL &= "Gas5Max,Gas5Avr,Gas5Min,Gas5MaxDate,Gas5MinDate,Gas5Warning,Gas5Alarm,Gas5Stel,Gas5Twa,Gas5Ratio,Gas5Third,"
            sSQL &= "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
            sSQL &= "Gas6Name,Gas6Full,Gas6Desit,Gas6Enable,Gas6Point,Gas6Unit,"
            sSQL &= "Gas6Max,Gas6Avr,Gas6Min,Gas6MaxDate,Gas6MinDate,Gas6Warning,Gas6Alarm,Gas6Stel,Gas6Twa,Gas6Ratio,Gas6Third,"
            sSQL &= "Gas6_IRHiFs, Gas6_IRHiChg, Gas6_IRHiPnt, Gas6_IRHiUnit,"
            ' Model follows the six gas groups and is filled by the literal appended after the
            ' loop ends.
            sSQL &= "Model) Values ("

            sSQL &= maxSeq & ","
            ' An empty or Nothing name is stored as a single space, and embedded quotes are
            ' doubled, so it's becomes it''s inside the literal.
            sSQL = sSQL & "'" & IIf(Len(GasBase.Names) > 0, Replace(GasBase.Names, "'", "''"), " ") & "',"
            ' Dates are formatted with LocaleDateFormat and wrapped in #, the Access SQL date
            ' literal form, so that format must be one the database can parse.
            sSQL = sSQL & "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"
            sSQL = sSQL & "#" & Format(GasBase.Last, LocaleDateFormat) & "#,"
            sSQL = sSQL & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            sSQL = sSQL & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            sSQL = sSQL & "'" & g_ClsOther.ChkNullsQuotes(GasBase.SerialNo, 20) & "',"
            ' Types is a fixed number here, not a GasBase field.
            sSQL = sSQL & CStr(11) & ","
            sSQL = sSQL & "'" & RomNumber.Read & "',"
            ' Numeric fields are appended bare, without quotes.
            sSQL = sSQL & (GasBase.Interval) & ","
            sSQL = sSQL & (GasBase.Sampling) & ","
            sSQL = sSQL & "'" & IIf(Len(GasBase.FolderID) > 0, Replace(GasBase.FolderID, "'", "''"), " ") & "',"
            sSQL = sSQL & (GasBase.Dcount) & ","
            sSQL = sSQL & GasBase.LunchBreak & ","
            sSQL = sSQL & (GasBase.LEL_lo) & ","
            sSQL = sSQL & (GasBase.LEL_hi) & ","
            sSQL = sSQL & (GasBase.ppm_lo) & ","
            sSQL = sSQL & (GasBase.ppm_hi) & ","
            sSQL = sSQL & (GasBase.vol_lo) & ","
            sSQL = sSQL & (GasBase.vol_hi) & ","

            Dim x As Integer
            ' This runs SensorCount (6) times, and each pass adds one Gas block of values for the
            ' six Gas column groups above.
            For x = 0 To SensorCount - 1
                'Gas Data
                sSQL = sSQL & "'" & IIf(Len(GasLists(x).Names) > 0, Replace(GasLists(x).Names, "'", "''"), " ") & "','"
                ' Each quoted value is opened by the trailing quote of the previous line and
                ' closed by the leading text of the next, so the quote pairs span lines and must
                ' be edited together.
                sSQL = sSQL & Replace(CStr(GasLists(x).FullScale), "'", "''") & "','"
                sSQL = sSQL & Replace(CStr(GasLists(x).Digit), "'", "''") & "',"
                ' Enabled is written as an unquoted True or False literal.
                sSQL = sSQL & IIf(GasLists(x).Enabled, "True", "False") & ","
                sSQL = sSQL & GasLists(x).Points & ",'"
                sSQL = sSQL & IIf(Len(GasLists(x).Units) > 0, Replace(GasLists(x).Units, "'", "''"), " ") & "',"
                sSQL = sSQL & "'" & Replace(CStr(GasLists(x).Max), "'", "''") & "','"
                sSQL = sSQL & Replace(CStr(GasLists(x).Avr), "'", "''") & "','"
                sSQL = sSQL & Replace(CStr(GasLists(x).Min), "'", "''") & "',"
                sSQL = sSQL & "#" & Format(GasLists(x).MaxDate, LocaleDateFormat) & "#,"
                sSQL = sSQL & "#" & Format(GasLists(x).MinDate, LocaleDateFormat) & "#,'"
                sSQL = sSQL & Replace(CStr(GasLists(x).Warning), "'", "''") & "','"
                sSQL = sSQL & Replace(CStr(GasLists(x).Alarm), "'", "''") & "','"
                sSQL = sSQL & Replace(CStr(GasLists(x).Stel), "'", "''") & "','"
                sSQL = sSQL & Replace(CStr(GasLists(x).Twa), "'", "''") & "',"
                ' Ratio is the only per-gas value among these that is not quoted.
                sSQL = sSQL & CStr(GasLists(x).Ratio) & ",'"
                ' AlarmH fills the GasNThird column, the 17th in each group.
                sSQL = sSQL & Replace(CStr(GasLists(x).AlarmH), "'", "''") & "',"

                'GX6000
                sSQL = sSQL & CStr(GasLists(x).IR_Hi_FullScale) & ","
                sSQL = sSQL & CStr(GasLists(x).IR_Hi_Chg) & ","
                sSQL = sSQL & CStr(GasLists(x).IR_Hi_Point) & ",'"
                sSQL = sSQL & Replace(GasLists(x).IR_Hi_Unit, "'", "''") & "'"

                ' Every pass ends with a comma, including the last, which is why the Model literal
                ' is appended after the loop.
                sSQL = sSQL & ","
            Next
            sSQL &= "'GX-6100');"
            logOleDB.ExecuteSql(sSQL)

            'Snapshot Datas
            'Get Last Sequence No
            sSQL = "SELECT MAX(SEQNO)+1"
            sSQL &= " FROM SnapShot"
            Dim maxValue As Object = logOleDB.SelectSqlScalar(sSQL)
            Dim snapSeq As Long
            ' Same empty-table rule as the header: the first snapshot row gets 1.
            If maxValue Is DBNull.Value Then
                snapSeq = 1
            Else
                snapSeq = CLng(maxValue)
            End If

            sSQL = "Insert Into SnapShot (SeqNo,"
            sSQL &= "RelNo ,UserID ,StationID, SerialNo ,WriteDates ,Dates ,"
            ' Within each group Enable comes after Unit, unlike Log_Head, and the loop below
            ' writes values in this order.
            sSQL &= "Gas1Name,Gas1Full,Gas1Desit,Gas1Point,Gas1Unit,Gas1Enable,Gas1val,Gas1sts,"
            sSQL &= "Gas2Name,Gas2Full,Gas2Desit,Gas2Point,Gas2Unit,Gas2Enable,Gas2val,Gas2sts,"
            sSQL &= "Gas3Name,Gas3Full,Gas3Desit,Gas3Point,Gas3Unit,Gas3Enable,Gas3val,Gas3sts,"
            sSQL &= "Gas4Name,Gas4Full,Gas4Desit,Gas4Point,Gas4Unit,Gas4Enable,Gas4val,Gas4sts,"
            sSQL &= "Gas5Name,Gas5Full,Gas5Desit,Gas5Point,Gas5Unit,Gas5Enable,Gas5val,Gas5sts,"
            sSQL &= "Gas6Name,Gas6Full,Gas6Desit,Gas6Point,Gas6Unit,Gas6Enable,Gas6val,Gas6sts) values ("

            ' RelNo takes the header SeqNo computed above, linking this row to the Log_Head row
            ' just inserted.
            sSQL &= snapSeq & "," & maxSeq & ","
            sSQL = sSQL & "'" & g_ClsOther.ChkNullsQuotes(GasBase.UserID, 16) & "',"
            sSQL = sSQL & "'" & g_ClsOther.ChkNullsQuotes(GasBase.StationID, 16) & "',"
            sSQL = sSQL & "'" & g_ClsOther.ChkNullsQuotes(GasBase.SerialNo, 16) & "',"
            ' WriteDates records the time this row is built, while Dates copies the same
            ' GasBase.Dates stored in the header.
            sSQL = sSQL & "#" & Format(Now(), LocaleDateFormat) & "#,"
            sSQL = sSQL & "#" & Format(GasBase.Dates, LocaleDateFormat) & "#,"

            ' This must run the same number of times as the header loop and fill the six Gas
            ' groups. GasDatasSnap needs at least as many entries as GasLists.
            For x = 0 To SensorCount - 1
                sSQL = sSQL & "'" & IIf(Len(GasLists(x).Names) > 0, Replace(GasLists(x).Names, "'", "''"), " ") & "',"
                sSQL = sSQL & "'" & Replace(CStr(GasLists(x).FullScale), "'", "''") & "',"
                sSQL = sSQL & "'" & Replace(CStr(GasLists(x).Digit), "'", "''") & "',"
                sSQL = sSQL & CStr(GasLists(x).Points) & ",'"
                sSQL = sSQL & IIf(Len(GasLists(x).Units) > 0, Replace(GasLists(x).Units, "'", "''"), " ") & "',"
                sSQL = sSQL & IIf(GasLists(x).Enabled, "True", "False") & ","
                sSQL = sSQL & "'" & Replace(CStr(GasDatasSnap(x).Values), "'", "''") & "',"
                ' The last sensor closes the VALUES list with ); and the others append a comma, so
                ' SensorCount decides where the statement ends.
                sSQL = sSQL & GasDatasSnap(x).Events & IIf(x = SensorCount - 1, ");", ",")
            Next
            logOleDB.ExecuteSql(sSQL)
        End If
    End Sub
End Class
