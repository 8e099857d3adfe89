Imports DockingE2.General

Partial Public Class NineK
    Inherits BaseDevice

#Region "Constants"
    ''' <summary>
    ''' N/A marker written into the empty history buffer, as the other models use -101.
    ''' </summary>
    Private Const IGNORE_DATA As Integer = -101
    ''' <summary>
    ''' The "no date" value of the buffers, the same #1/1/1900# the date parsers return.
    ''' </summary>
    Private Const DEFAULT_DATE As Date = #1/1/1900#
    ''' <summary>
    ''' Password of the log database. It is also the lock that serialises the log writes; a
    ''' constant string is interned, so it is the same object as the literal locked in
    ''' getAllParameter.
    ''' </summary>
    Private Const ACCPWD As String = "<DB_PASSWORD>"
#End Region

#Region "Enums"
    ''' <summary>
    ''' Bump function state before the detector reports one: on (1).
    ''' </summary>
    Private Enum BumpFunctionStatus As Integer
        [On] = 1
    End Enum

    ''' <summary>
    ''' Bump interval before the detector reports one: none (-1).
    ''' </summary>
    Private Enum BumpFunctionInterval As Integer
        none = -1
    End Enum

    ''' <summary>
    ''' Log_Head TYPES of the power on/off header.
    ''' </summary>
    Private Enum EventTypeEnum As Integer
        enumPower = 7
    End Enum
#End Region

#Region "Alarm trend"
    ''' <summary>
    ''' Stores the Log_Head row of the alarm trend whose header SetHeader has just read, unless
    ''' that header is already stored. Dcount counts the trend file's 32-byte records plus the
    ''' events of this header.
    ''' </summary>
    Private Sub InsertAlarmTrend(ByVal logOleDB As General.OleDbCon)
        If CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadAlarm) >= 0 Then Exit Sub

        Dim i As Integer, fno As Integer
        Dim datafilename As String
        Dim sql As String, SeqNo As Long, obj As Object

        If GasBase.Names <> "" Then
            datafilename = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & ValideName(Trim(GasBase.SerialNo)) & "\" & g_ClsOther.SwitchRL(GasBase.FolderID) & "\" & _
                           ValideName(GasBase.Names) & m_TrendSuffix
            fno = FreeFile()
            FileOpen(fno, datafilename, OpenMode.Binary, OpenAccess.Read)
            GasBase.Dcount = (LOF(fno) / 32) + mEventCount - mUnitEventCount
            FileClose(fno)
        End If

        sql = "SELECT MAX(SEQNO)+1"
        sql = sql & " FROM Log_Head"
        obj = logOleDB.SelectSqlScalar(sql)
        If obj Is DBNull.Value Then
            SeqNo = 1
        Else
            SeqNo = CLng(obj)
        End If

        sql = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H"
        For i = 0 To UBound(GasLists)
            sql = sql & ",Gas" & (i + 1) & "Name,Gas" & (i + 1) & "Full,Gas" & (i + 1) & "Desit,Gas" & (i + 1) & "Enable,Gas" & (i + 1) & "Point,Gas" & (i + 1) & "Unit,Gas" & (i + 1) & "UpperLimit," & _
                        "Gas" & (i + 1) & "Max,Gas" & (i + 1) & "Avr,Gas" & (i + 1) & "Min,Gas" & (i + 1) & "MaxDate,Gas" & (i + 1) & "MinDate," & _
                        "Gas" & (i + 1) & "Warning,Gas" & (i + 1) & "Alarm,Gas" & (i + 1) & "Stel,Gas" & (i + 1) & "Twa,Gas" & (i + 1) & "Ratio,Gas" & (i + 1) & "Third," & _
                        "Gas" & (i + 1) & "_IRHiFs,Gas" & (i + 1) & "_IRHiChg,Gas" & (i + 1) & "_IRHiPnt,Gas" & (i + 1) & "_IRHiUnit"
        Next
        sql = sql & ") Values (?,?,?,?,?,?,?," & HeaderTypeEnums.enumHeadAlarm & ",?,?,?,?,?,?,?,?,?,?,?,?,?,?,"
        Dim values As New List(Of Object) From {SeqNo, IIf(Len(GasBase.Names) > 0, GasBase.Names, " "), GasBase.Dates, GasBase.Last,
            g_ClsOther.ChkNulls(GasBase.UserID, 16), g_ClsOther.ChkNulls(GasBase.StationID, 16), g_ClsOther.ChkNulls(GasBase.SerialNo, 20),
            Model, RomNumber.Read, GasBase.Interval, GasBase.Sampling, IIf(Len(GasBase.FolderID) > 0, GasBase.FolderID, " "),
            GasBase.Dcount, GasBase.LunchBreak, GasBase.LEL_lo, GasBase.LEL_hi, GasBase.ppm_lo, GasBase.ppm_hi, GasBase.vol_lo, GasBase.vol_hi, GasBase.A1H}
        For i = 0 To UBound(GasLists)
            sql = sql & "?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?" & IIf(i = UBound(GasLists), ");", ",")
            values.AddRange(New Object() {IIf(Len(GasLists(i).Names) > 0, GasLists(i).Names, " "), CStr(GasLists(i).FullScale), CStr(GasLists(i).Digit), GasLists(i).Enabled,
                GasLists(i).Points, IIf(Len(GasLists(i).Units) > 0, GasLists(i).Units, " "), CStr(GasLists(i).Upper_Limit), CStr(GasLists(i).Max), CStr(GasLists(i).Avr), CStr(GasLists(i).Min),
                GasLists(i).MaxDate, GasLists(i).MinDate, CStr(GasLists(i).Warning), CStr(GasLists(i).Alarm), CStr(GasLists(i).Stel), CStr(GasLists(i).Twa),
                GasLists(i).Ratio, CStr(GasLists(i).AlarmH), GasLists(i).IR_Hi_FullScale, GasLists(i).IR_Hi_Chg, GasLists(i).IR_Hi_Point, GasLists(i).IR_Hi_Unit & ""})
        Next
        logOleDB.ExecuteSql(sql, values.ToArray())
    End Sub
#End Region

#Region "Alarm events"
    ''' <summary>
    ''' Reads the alarm-event area of a flash dump: every slot that starts with EE EE holds a
    ''' header and then two-byte events (gas &amp;H70 + n, event code) up to an erased byte.
    ''' Each slot's events are stored under an "Alarm Events" header. Returns 0, or -9 after
    ''' rolling back.
    ''' </summary>
    Friend Function AlarmEventFileRead(ByVal deviceId As Integer, ByVal con As General.OleDbCon, ByVal fileName As String) As Integer
        Dim iCnt As Integer
        Dim fno As Integer = 0
        Dim vDat() As Byte
        Try
            con.Begin()

            fno = FreeFile()
            FileOpen(fno, fileName, OpenMode.Binary, OpenAccess.Read)

            For adr As Long = EventAlarmSectorSp To EventAlarmSectorEp + EventAlarmSectorSz - 1 Step LG_ALARM_EVENT_SZ
                vDat = getFlashDump(fno, adr, LG_ALARM_EVENT_SZ)
                If (vDat(0) = &HEE) And (vDat(1) = &HEE) Then
                    ClearHeaderBuffer()
                    ClearEventBuffer()
                    iCnt = 0
                    SetHeader(vDat, iCnt, con, HeaderTypeEnums.enumHeadAlarm)
                    iCnt += 2
                    While iCnt < LG_ALARM_EVENT_SZ - 1 AndAlso vDat(iCnt) <> &HFF
                        If Not SetEventData(vDat, iCnt, con) Then Exit While
                    End While
                    If mDataCount > 0 Then
                        InsertAlarmEvent(con)
                        mDataCount = 0
                    End If
                End If
            Next

            con.CommitSubTrans()
            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            con.RollbackSubTrans()
            Return -9
        Finally
            If fno <> 0 Then FileClose(fno)
        End Try
    End Function

    ''' <summary>
    ''' Decodes one two-byte event at st into GasDatas(mDataCount), dated with the header's date:
    ''' the gas number (byte - &amp;H70, &amp;HF is the body) and the event code. st moves on by 2.
    ''' </summary>
    Public Function SetEventData(ByVal vData() As Byte, ByRef st As Integer, ByVal logOleDB As General.OleDbCon) As Boolean
        Try
            GasDatas(mDataCount).GasNo = vData(st) - &H70
            st += 1
            GasDatas(mDataCount).Events = g_ClsOther.CheckToEventValue(CInt(vData(st)))
            st += 1
            GasDatas(mDataCount).Dates = GasBase.Dates
            mDataCount += 1
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Stores the buffered alarm events under their "Alarm Events" header (made when missing);
    ''' an event already stored with the same gas, date and type is skipped.
    ''' </summary>
    Private Sub InsertAlarmEvent(ByVal logOleDB As General.OleDbCon)
        Dim i As Integer
        Dim seq As Long
        Dim obj As Object
        Dim itmp As Long
        Dim sql As String

        seq = CheckDuplicate(logOleDB, HeaderTypeEnums.enumHeadAlarmEvent)
        If seq < 0 Then
            obj = logOleDB.SelectSqlScalar("SELECT MAX(SEQNO)+1 FROM Log_Head")
            If obj Is DBNull.Value Then
                seq = 1
            Else
                seq = CLng(obj)
            End If

            sql = "Insert Into Log_Head(SeqNo,[Names],Dates,[Last],UserID,StationID,SerialNo,Types,Model,RomNum,[Interval],Sampling,FolderID,Dcount,LunchBreak,LEL_lo,LEL_hi,ppm_lo,ppm_hi,vol_lo,vol_hi,A1H"
            For i = 0 To 3
                sql = sql & ",Gas" & (i + 1) & "Name,Gas" & (i + 1) & "Full,Gas" & (i + 1) & "Desit,Gas" & (i + 1) & "Enable,Gas" & (i + 1) & "Point,Gas" & (i + 1) & "Unit," & _
                            "Gas" & (i + 1) & "Max,Gas" & (i + 1) & "Avr,Gas" & (i + 1) & "Min,Gas" & (i + 1) & "MaxDate,Gas" & (i + 1) & "MinDate," & _
                            "Gas" & (i + 1) & "Warning,Gas" & (i + 1) & "Alarm,Gas" & (i + 1) & "Stel,Gas" & (i + 1) & "Twa,Gas" & (i + 1) & "Ratio,Gas" & (i + 1) & "Third," & _
                            "Gas" & (i + 1) & "_IRHiFs,Gas" & (i + 1) & "_IRHiChg,Gas" & (i + 1) & "_IRHiPnt,Gas" & (i + 1) & "_IRHiUnit"
            Next
            sql = sql & ") Values (?,'Alarm Events',?,?,?,?,?," & HeaderTypeEnums.enumHeadAlarmEvent & ",?,?,?,?,'-----',?,?,?,?,?,?,?,?,?,"
            Dim values As New List(Of Object) From {seq, GasBase.Dates, GasBase.Last, g_ClsOther.ChkNulls(GasBase.UserID, 16), g_ClsOther.ChkNulls(GasBase.StationID, 16), g_ClsOther.ChkNulls(GasBase.SerialNo, 20),
                Model, RomNumber.Read, GasBase.Interval, GasBase.Sampling, GasBase.Dcount, GasBase.LunchBreak, GasBase.LEL_lo, GasBase.LEL_hi, GasBase.ppm_lo, GasBase.ppm_hi, GasBase.vol_lo, GasBase.vol_hi, GasBase.A1H}
            For i = 0 To 3
                sql = sql & "?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?" & IIf(i = 3, ");", ",")
                values.AddRange(New Object() {IIf(Len(GasLists(i).Names) > 0, GasLists(i).Names, " "), CStr(GasLists(i).FullScale), CStr(GasLists(i).Digit), GasLists(i).Enabled,
                    GasLists(i).Points, IIf(Len(GasLists(i).Units) > 0, GasLists(i).Units, " "), CStr(GasLists(i).Max), CStr(GasLists(i).Avr), CStr(GasLists(i).Min),
                    GasLists(i).MaxDate, GasLists(i).MinDate, CStr(GasLists(i).Warning), CStr(GasLists(i).Alarm), CStr(GasLists(i).Stel), CStr(GasLists(i).Twa),
                    GasLists(i).Ratio, CStr(GasLists(i).AlarmH), GasLists(i).IR_Hi_FullScale, GasLists(i).IR_Hi_Chg, GasLists(i).IR_Hi_Point, GasLists(i).IR_Hi_Unit & ""})
            Next
            logOleDB.ExecuteSql(sql, values.ToArray())
        End If

        For j As Long = 0 To mDataCount - 1
            sql = "SELECT count(*)"
            sql = sql & " FROM Alarm_Event"
            sql = sql & " Where RelNo=?"
            sql = sql & " And GasNo=?"
            sql = sql & " And Dates=?"
            sql = sql & " And Alarm_Type = ?;"
            obj = logOleDB.SelectSqlScalar(sql, seq, GasDatas(j).GasNo, GasDatas(j).Dates, GasDatas(j).Events)
            If CInt(obj) = 0 Then
                obj = logOleDB.SelectSqlScalar("SELECT MAX(SEQNO)+1 FROM Alarm_Event")
                If obj Is System.DBNull.Value Then
                    itmp = 1
                Else
                    itmp = CLng(obj)
                End If

                sql = "Insert Into Alarm_Event(SeqNo,RelNo,GasNo,GasName,Alarm_Type,Dates) Values (?,?,?,?,?,?)"
                Dim gasName As String
                If GasDatas(j).GasNo = &HF Then
                    gasName = "Body"
                Else
                    gasName = g_ClsOther.GasNameAndUnitStr(GasLists(GasDatas(j).GasNo).Names, GasLists(GasDatas(j).GasNo).Units, _
                                                           GasLists(GasDatas(j).GasNo).FullScale, GasLists(GasDatas(j).GasNo).Points)
                End If
                logOleDB.ExecuteSql(sql, itmp, seq, GasDatas(j).GasNo, gasName, GasDatas(j).Events, GasDatas(j).Dates)
            End If
        Next
    End Sub
#End Region

End Class
