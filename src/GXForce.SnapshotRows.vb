' Writes one GX-Force snapshot into the log database as a Log_Head header row plus one linked
' SnapShot row, both built as literal SQL strings. InsertSnapShot first asks CheckDuplicate
' whether a snapshot header already exists, and only when none does it takes new sequence numbers
' from each table's current maximum. Header values come from GasBase and the per-sensor GasLists
' entries, and readings come from GasDatasSnap. Quoted text has its single quotes doubled, mostly
' through EscapeQuotes. The SnapShot row stores the new Log_Head SeqNo in its RelNo column, so the
' header insert must run first.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports List_Renamed = System.Collections.ArrayList
Imports Microsoft.VisualBasic.Compatibility
Imports System.Runtime.InteropServices

Imports DockingE2.General
Imports DockingE2.BaseCommunication.clsSDM
Imports DockingE2.BaseCommunication.clsSerial

Partial Public Class GXForce
    Inherits BaseDevice

    '[Business Logic Layer]

#Region " Object Data Access - InsertSnapShot "

    ''' <summary>
    ''' Two ExecuteSql calls run in order on the same connection: the header insert, then the
    ''' snapshot insert that points back to it.
    ''' </summary>
    Private Sub InsertSnapShot(ByVal logOleDB As OleDbCon)
        Dim iSeq As Integer
        Dim newParentRelNo, newRelNo As Long
        Dim sSql, strValue As String
        Dim rstSqlScalar As Object
        
        '--- Get RelNo that it rceordset have or not
        newParentRelNo = CheckDuplicate(logOleDB, mdlCalibrationStation.HeaderTypeEnums.enumHeadSnapShot)

        ' A negative result means no matching header exists; any value of zero or more skips both
        ' inserts entirely.
        If newParentRelNo < 0 Then

            sSql = "SELECT MAX(SEQNO)+1"
            sSql = sSql & " FROM Log_Head"

            rstSqlScalar = logOleDB.SelectSqlScalar(sSql)
            ' MAX over an empty table yields NULL, so the first header gets 1; otherwise a table
            ' whose highest SeqNo is 41 gives 42.
            If rstSqlScalar Is DBNull.Value Then
                newParentRelNo = 1
            Else
                newParentRelNo = CLng(rstSqlScalar)
            End If

            '--- Insert data of Log_Head
            sSql = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,"
            sSql = sSql & "Gas1Name,Gas1Full,Gas1DESIT,Gas1Enable,Gas1Point,Gas1Unit," _
                        & "Gas1Max,Gas1Avr,Gas1Min,Gas1MaxDate,Gas1MinDate,Gas1Warning,Gas1Alarm,Gas1Stel,Gas1Twa,Gas1Ratio,Gas1Third," _
                        & "Gas1_IRHiFs, Gas1_IRHiChg, Gas1_IRHiPnt, Gas1_IRHiUnit,"
            sSql = sSql & "Gas2Name,Gas2Full,Gas2Desit,Gas2Enable,Gas2Point,Gas2Unit,"
            sSql = sSql & "Gas2Max,Gas2Avr,Gas2Min,Gas2MaxDate,Gas2MinDate,Gas2Warning,Gas2Alarm,Gas2Stel,Gas2Twa,Gas2Ratio,Gas2Third," _
                        & "Gas2_IRHiFs, Gas2_IRHiChg, Gas2_IRHiPnt, Gas2_IRHiUnit,"
            sSql = sSql & "Gas3Name,Gas3Full,Gas3Desit,Gas3Enable,Gas3Point,Gas3Unit,"
            sSql = sSql & "Gas3Max,Gas3Avr,Gas3Min,Gas3MaxDate,Gas3MinDate,Gas3Warning,Gas3Alarm,Gas3Stel,Gas3Twa,Gas3Ratio,Gas3Third," _
                        & "Gas3_IRHiFs, Gas3_IRHiChg, Gas3_IRHiPnt, Gas3_IRHiUnit,"
            sSql = sSql & "Gas4Name,Gas4Full,Gas4Desit,Gas4Enable,Gas4Point,Gas4Unit,"
            sSql = sSql & "Gas4Max,Gas4Avr,Gas4Min,Gas4MaxDate,Gas4MinDate,Gas4Warning,Gas4Alarm,Gas4Stel,Gas4Twa,Gas4Ratio,Gas4Third," _
                        & "Gas4_IRHiFs, Gas4_IRHiChg, Gas4_IRHiPnt, Gas4_IRHiUnit,"
            sSql = sSql & "Gas5Name,Gas5Full,Gas5Desit,Gas5Enable,Gas5Point,Gas5Unit,"
            sSql = sSql & "Gas5Max,Gas5Avr,Gas5Min,Gas5MaxDate,Gas5MinDate,Gas5Warning,Gas5Alarm,Gas5Stel,Gas5Twa,Gas5Ratio,Gas5Third," _
                        & "Gas5_IRHiFs, Gas5_IRHiChg, Gas5_IRHiPnt, Gas5_IRHiUnit,"
            sSql = sSql & "Model) " _
                         & "Values ("

            ' SeqNo is written as a bare number, so no quoting is needed.
            sSql = sSql & newParentRelNo & ","

            ' An empty name is stored as a single space rather than an empty string, and embedded
            ' quotes are doubled, so O'Neil becomes O''Neil.
            sSql = sSql & "'" & VB.IIf(Microsoft.VisualBasic.Len(Me.GasBase.Names) > 0, VB.Replace(Me.GasBase.Names, "'", "''"), " ") & "',"

            '--- Interval Dates Cycle
            sSql = sSql & "#" & VB.Format(Me.GasBase.Dates, LocaleDateFormat) & "#,"
            ' The # delimiters make these Jet/Access date literals, so LocaleDateFormat must
            ' produce a form the database engine can parse.
            sSql = sSql & "#" & VB.Format(Me.GasBase.Last, LocaleDateFormat) & "#,"

            sSql = sSql & "'" & g_ClsOther.ChkNullsQuotes(Me.GasBase.UserID, 16) & "',"
            sSql = sSql & "'" & g_ClsOther.ChkNullsQuotes(Me.GasBase.StationID, 16) & "',"
            sSql = sSql & "'" & g_ClsOther.ChkNullsQuotes(Me.GasBase.SerialNo, 20) & "',"
            sSql = sSql & 11 & ","

            '--- RomNumber                      
            sSql = sSql & "'" & Me.RomNumber.Read & "',"

            '--- Interval Sample Time
            sSql = sSql & Me.GasBase.Interval & ","
            sSql = sSql & Me.GasBase.Sampling & ","

            sSql = sSql & "'" & VB.IIf(Microsoft.VisualBasic.Len(Me.GasBase.FolderID) > 0, VB.Replace(Me.GasBase.FolderID, "'", "''"), " ") & "',"

            '--- Number of Data datas
            sSql = sSql & Me.GasBase.Dcount & ","
            sSql = sSql & Me.GasBase.LunchBreak & ","

            '--- LEL ppm volume
            sSql = sSql & Me.GasBase.LEL_lo & ","
            sSql = sSql & Me.GasBase.LEL_hi & ","
            sSql = sSql & Me.GasBase.ppm_lo & ","
            sSql = sSql & Me.GasBase.ppm_hi & ","
            sSql = sSql & Me.GasBase.vol_lo & ","
            sSql = sSql & Me.GasBase.vol_hi & ","

            ' SensorCount - 1 + 1 equals SensorCount, so this runs SensorCount + 1 times. The
            ' column list names exactly five gas groups, so the value counts match only when
            ' SensorCount is 4, and GasLists must hold that many entries.
            For iSeq = 0 To SensorCount - 1 + 1
                ' Each pass emits 21 values in the column order Name, Full, Desit, Enable, Point,
                ' Unit, then the Max through Third group, then the four IR_Hi values; Digit fills
                ' the Desit column.
                sSql = sSql & "'" & VB.IIf(Microsoft.VisualBasic.Len(GasLists(iSeq).Names) > 0, VB.Replace(GasLists(iSeq).Names, "'", "''"), " ") & "','" _
                             & EscapeQuotes(GasLists(iSeq).FullScale) & "','" & EscapeQuotes(GasLists(iSeq).Digit) & "'," _
                             & VB.IIf(GasLists(iSeq).Enabled, "True", "False") & ","
                sSql = sSql & GasLists(iSeq).Points & ",'" & VB.IIf(Microsoft.VisualBasic.Len(GasLists(iSeq).Units) > 0, VB.Replace(GasLists(iSeq).Units, "'", "''"), " ") & "',"

                sSql = sSql & "'" & EscapeQuotes(GasLists(iSeq).Max) & "','" & EscapeQuotes(GasLists(iSeq).Avr) & "','" & EscapeQuotes(GasLists(iSeq).Min) & "',"
                sSql = sSql & "#" & VB.Format(GasLists(iSeq).MaxDate, LocaleDateFormat) & "#,#" & VB.Format(GasLists(iSeq).MinDate, LocaleDateFormat) & "#,'"

                sSql = sSql & EscapeQuotes(GasLists(iSeq).Warning) & "','" & EscapeQuotes(GasLists(iSeq).Alarm) & "','" & EscapeQuotes(GasLists(iSeq).Stel) & "','" & EscapeQuotes(GasLists(iSeq).Twa) & "',"
                ' Ratio is written unquoted as a number, while AlarmH is quoted and fills the
                ' Third column.
                sSql = sSql & GasLists(iSeq).Ratio & ",'" & EscapeQuotes(GasLists(iSeq).AlarmH) & "',"

                sSql = sSql & GasLists(iSeq).IR_Hi_FullScale & "," & GasLists(iSeq).IR_Hi_Chg & "," & GasLists(iSeq).IR_Hi_Point & ",'" & VB.Replace(GasLists(iSeq).IR_Hi_Unit, "'", "''") & "'"

                ' Every gas group ends with a comma, because the Model value still follows.
                sSql = sSql & ","
            Next iSeq
            ' The fixed model text closes the column list and ends the statement.
            sSql = sSql & "'GX-Force');"

            logOleDB.ExecuteSql(sSql)

            ' SnapShot keeps its own sequence, independent of Log_Head, and uses the same MAX+1
            ' rule with 1 for an empty table.
            sSql = "SELECT MAX(SEQNO)+1"
            sSql = sSql & " FROM SnapShot"

            rstSqlScalar = logOleDB.SelectSqlScalar(sSql)
            If rstSqlScalar Is DBNull.Value Then
                newRelNo = 1
            Else
                newRelNo = CLng(rstSqlScalar)
            End If

            '--- Write Snap
            sSql = "Insert Into SnapShot (SeqNo,"
            sSql = sSql & "RelNo ,UserID ,StationID, SerialNo ,WriteDates ,Dates ,"
            sSql = sSql & "Gas1Name,Gas1Full,Gas1Desit,Gas1Point,Gas1Unit,Gas1Enable,Gas1val,Gas1sts,"
            sSql = sSql & "Gas2Name,Gas2Full,Gas2Desit,Gas2Point,Gas2Unit,Gas2Enable,Gas2val,Gas2sts,"
            sSql = sSql & "Gas3Name,Gas3Full,Gas3Desit,Gas3Point,Gas3Unit,Gas3Enable,Gas3val,Gas3sts,"
            sSql = sSql & "Gas4Name,Gas4Full,Gas4Desit,Gas4Point,Gas4Unit,Gas4Enable,Gas4val,Gas4sts,"
            sSql = sSql & "Gas5Name,Gas5Full,Gas5Desit,Gas5Point,Gas5Unit,Gas5Enable,Gas5val,Gas5sts) values ("
            ' The first number is the snapshot's own SeqNo; the second is the header SeqNo from
            ' above, stored as RelNo to link the two rows.
            sSql = sSql & newRelNo & "," & newParentRelNo & ","
            sSql = sSql & "'" & g_ClsOther.ChkNullsQuotes(Me.GasBase.UserID, 16) & "',"
            sSql = sSql & "'" & g_ClsOther.ChkNullsQuotes(Me.GasBase.StationID, 16) & "',"
            sSql = sSql & "'" & g_ClsOther.ChkNullsQuotes(Me.GasBase.SerialNo, 16) & "',"
            ' WriteDates records when this row was written, while Dates repeats the device date
            ' taken from GasBase.
            sSql = sSql & "#" & VB.Format(Now, LocaleDateFormat) & "#,"
            sSql = sSql & "#" & VB.Format(Me.GasBase.Dates, LocaleDateFormat) & "#,"

            ' ----------------------------------------------------------------------------------
            ' Up to 5 Sensors, each sensor 0-4 has, one recordset = SnapShot field for display
            ' ----------------------------------------------------------------------------------
            For iSeq = 0 To SensorCount - 1 + 1
                ' Each sensor contributes eight values: name, full scale, digit, points, units,
                ' enabled, reading and status. Configuration comes from GasLists and the reading
                ' from GasDatasSnap at the same index.
                sSql = sSql & "'" & VB.IIf(Microsoft.VisualBasic.Len(GasLists(iSeq).Names) > 0, VB.Replace(GasLists(iSeq).Names, "'", "''"), " ") & "',"
                sSql = sSql & "'" & EscapeQuotes(GasLists(iSeq).FullScale) & "',"
                sSql = sSql & "'" & EscapeQuotes(GasLists(iSeq).Digit) & "',"
                sSql = sSql & GasLists(iSeq).Points & ",'"
                sSql = sSql & VB.IIf(Microsoft.VisualBasic.Len(GasLists(iSeq).Units) > 0, VB.Replace(GasLists(iSeq).Units, "'", "''"), " ") & "',"
                sSql = sSql & VB.IIf(GasLists(iSeq).Enabled, "True", "False") & ","
                sSql = sSql & "'" & EscapeQuotes(GasDatasSnap(iSeq).Values) & "',"
                ' Events is written unquoted. The last sensor closes the statement with ");" and
                ' earlier ones add a comma; with SensorCount 4, index 4 closes it.
                sSql = sSql & GasDatasSnap(iSeq).Events & VB.IIf(iSeq = SensorCount - 1 + 1, ");", ",")
            Next iSeq

            ' Runs only in the new-header branch, so a snapshot row is never written without a
            ' header inserted just before it.
            logOleDB.ExecuteSql(sSql)
        End If

    End Sub

    ''' <summary>
    ''' CStr lets non-string fields such as numeric scale or reading values go through the same
    ''' quote doubling, for example 12'5 becomes 12''5, before they are placed inside single quotes.
    ''' </summary>
    Private Function EscapeQuotes(ByVal value As Object) As String
        Return VB.Replace(CStr(value), "'", "''")
    End Function

#End Region

End Class
