' Resets and fills the in-memory buffers that hold a device's header, per-gas settings, bump-test
' history and event rows. The clear routines set each slot they visit back to sentinels: -101 for
' numbers, empty strings, and 1/1/1900 for dates. They also zero the counters. The setter routines
' then copy live values from the device's read objects, turning each channel into a port through
' ch2port and keeping sentinels where ch2port gives -1. setBumpBuffer patches results into column
' 0, the same column setHistBuffer fills, and AddEvents merges per-gas event numbers into rows
' that share a date.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Management
Imports DockingE2.BaseCommunication
Imports DockingE2.General
Partial Public Class EAGLE3
    Inherits BaseDevice
#Region "Firmware Ver1 50-11"
#Region "Field"

#End Region
#Region "ClearDataBuffer"

    'SETTING

    Private Sub ClearSettingBuffer()
        Dim ii As Integer

        ' The count is reset with the entries, so the buffer reads as empty even before the loop
        ' overwrites each slot.
        mSettingCnt = 0
        For ii = 0 To UBound(SettingDatas)
            SettingDatas(ii).SeqNo = 0
            SettingDatas(ii).ChangeDate = #1/1/1900#
            SettingDatas(ii).Pno = 0
            SettingDatas(ii).SettingData = ""
        Next ii
    End Sub

    Private Sub ClearHistBuffer()
        Dim ii As Integer
        Dim jj As Integer
        mCount = 0
        ' The inner loop resets rows 0 to 5 of the first dimension for each column the outer loop
        ' visits.
        For ii = 0 To UBound(GasDataHist, 2) - 1
            For jj = 0 To 5
                ' SeqNo uses -1 as its empty marker, unlike the -101 used for the measurement
                ' fields below.
                GasDataHist(jj, ii).SeqNo = -1        'Initialize SeqNo
                GasDataHist(jj, ii).After = -101
                GasDataHist(jj, ii).Before = -101
                GasDataHist(jj, ii).BumpJudge = 0
                GasDataHist(jj, ii).Enabled = False
                GasDataHist(jj, ii).Warn = -101
                GasDataHist(jj, ii).Alarm = -101
                GasDataHist(jj, ii).AlarmH = -101
                GasDataHist(jj, ii).Applied = -101
                GasDataHist(jj, ii).AppliedZero = -101
                GasDataHist(jj, ii).JudgeZero = -101 'V1.41 Add
                GasDataHist(jj, ii).BeforeZero = -101
                GasDataHist(jj, ii).AfterZero = -101

                GasDataHist(jj, ii).point = -101
                GasDataHist(jj, ii).Digit = -101
                GasDataHist(jj, ii).FullScale = -101
                GasDataHist(jj, ii).GasName = ""
                GasDataHist(jj, ii).unit = ""

                GasDataHist(jj, ii).Ratio = -101
                GasDataHist(jj, ii).LunchBreak = -101
                GasDataHist(jj, ii).IR_Hi_Chg = -101
                GasDataHist(jj, ii).IR_Hi_FullScale = -101
                GasDataHist(jj, ii).IR_Hi_Point = -101
                GasDataHist(jj, ii).IR_Hi_Unit = -101
            Next jj
        Next ii
    End Sub
    Private Sub ClearHeaderBuffer()
        Dim ii As Integer
        GasBase.LogNo = 0
        GasBase.Names = ""
        GasBase.Dates = #1/1/1900#
        GasBase.Last = #1/1/1900#
        GasBase.SerialNo = g_ClsOther.ChkNulls(" ", 20)
        GasBase.StationID = g_ClsOther.ChkNulls(" ", 16)
        GasBase.UserID = g_ClsOther.ChkNulls(" ", 16)
        GasBase.FolderID = ""
        GasBase.Interval = 0
        GasBase.Sampling = 0
        GasBase.BarHole = False
        GasBase.Dcount = 0
        GasBase.LunchBreak = 0
        GasBase.LEL_lo = 0
        GasBase.LEL_hi = 0
        GasBase.ppm_lo = 0
        GasBase.ppm_hi = 0
        GasBase.vol_lo = 0
        GasBase.vol_hi = 0
        ' TimeCount is indexed in step with GasLists, so it needs at least GasLists.Length
        ' entries.
        For ii = 0 To GasLists.Length - 1
            With GasLists(ii)
                .Names = ""
                .FullScale = -101
                .Upper_Limit = -101
                .Digit = -101
                .Points = -101
                .Units = ""
                .Avr = -101
                .Max = -101
                .Min = -101
                .MaxDate = #1/1/1900#
                .MinDate = #1/1/1900#
                .Enabled = False
                .Warning = -101
                .Alarm = -101
                .Stel = -101
                .Twa = -101
                .Ratio = -101
                .IR_Hi_Chg = -101
                .IR_Hi_FullScale = -101
                .IR_Hi_Point = -101
                .IR_Hi_Unit = ""
            End With
            TimeCount(ii) = 0
        Next ii
        ' Zeroing mEventCount makes AddEvents treat every row as free and start appending at index
        ' 0.
        cntEvent = 0
        curDate = #1/1/1900#
        mUnitEventCount = 0
        mEventCount = 0
    End Sub
#End Region
#Region "Setting"
    ''' <summary>
    ''' Unlike ClearHeaderBuffer, this marks the header as a new record (LogNo -1) and stamps both
    ''' Dates and Last with the current time. It then fills each gas entry from the device's current
    ''' settings.
    ''' </summary>
    Friend Overrides Sub setHeaderBuffer()
        Dim ii As Integer
        Dim port As Integer
        GasBase.LogNo = -1
        GasBase.Names = ""
        GasBase.Dates = Now
        GasBase.Last = Now
        GasBase.SerialNo = SerialNumber.Read
        GasBase.StationID = Station
        GasBase.UserID = User
        GasBase.FolderID = ""
        GasBase.Interval = IntervalTrendCycle.Read

        GasBase.Sampling = 0
        GasBase.BarHole = False
        GasBase.Dcount = 0
        GasBase.LunchBreak = 0

        GasBase.LEL_lo = 0
        GasBase.LEL_hi = 0
        GasBase.ppm_lo = 0
        GasBase.ppm_hi = 0
        GasBase.vol_lo = 0
        GasBase.vol_hi = 0

        For ii = 0 To GasLists.Length - 1
            With GasLists(ii)
                ' ch2port gives -1 for a channel with no sensor port. For example, if channel 2
                ' maps to -1, GasLists(2) keeps the sentinels and Enabled stays False.
                port = ch2port(CShort(ii))
                If port = -1 Then
                    .Names = ""
                    .FullScale = -101
                    .Digit = -101
                    .Points = -101
                    .Units = ""
                    .Warning = -101
                    .Alarm = -101
                    .AlarmH = -101
                    .Stel = -101
                    .Twa = -101
                    .Enabled = False
                Else
                    ' The device values are read by port, not by the loop's channel index, so
                    ' channel and port order can differ.
                    .Names = Name.Read.Data(port)
                    .FullScale = FullScale.Read.Data(port)
                    .Digit = Digit.Read.Data(port)
                    .Points = Point.Read.Point(port)
                    .Units = g_ClsOther.CodeUnitStr(Unit.Read.Data(port))

                    ' Warning, alarm, high alarm, STEL and TWA thresholds come from the cmdA7
                    ' reply held for the same port.
                    .Warning = cmdA7(port).R.Warning.Value
                    .Alarm = cmdA7(port).R.Alarm.Value
                    .AlarmH = cmdA7(port).R.AlarmH.Value

                    .Stel = cmdA7(port).R.Stel.Value
                    .Twa = cmdA7(port).R.Twa.Value
                    .Enabled = True
                End If
                ' The statistics and IR fields are reset for every channel, mapped or not, so
                ' stale values from an earlier log never carry over.
                .Avr = -101
                .Max = -101
                .Min = -101
                .MaxDate = #1/1/1900#
                .MinDate = #1/1/1900#

                .IR_Hi_Chg = -101
                .IR_Hi_FullScale = -101
                .IR_Hi_Point = -101
                .IR_Hi_Unit = ""
            End With
            TimeCount(ii) = 0
        Next ii


        cntEvent = 0
        curDate = #1/1/1900#
        mUnitEventCount = 0
        mEventCount = 0

    End Sub
    ''' <summary>
    ''' The bump result is stored in history column 0, in the row given by the port, not by gasNo. A
    ''' gas with no port is ignored without error.
    ''' </summary>
    Friend Overrides Sub setBumpBuffer(ByVal gasNo As Short, ByVal after_result As Single, ByVal before_concentration As Single, ByVal judge As Single)
        Dim port As Integer
        port = ch2port(gasNo)
        If port <> -1 Then
            GasDataHist(port, 0).After = after_result
            GasDataHist(port, 0).Before = before_concentration
            GasDataHist(port, 0).BumpJudge = judge
        End If
    End Sub

    ''' <summary>
    ''' The history is cleared first, so only column 0 holds data afterwards. mCount = 1 records
    ''' that single entry, dated by mDates(0).
    ''' </summary>
    Friend Overrides Sub setHistBuffer(ByVal dates As Date)
        Dim i As Short
        Dim port As Integer
        Try
            ClearHistBuffer()
            mDates(0) = dates
            mCount = 1

            ' Rows are indexed by channel i, while the values are read through the mapped port.
            For i = 0 To m_SensorDataCount - 1
                port = ch2port(i)
                If port <> -1 Then
                    GasDataHist(i, 0).GasName = Name.Read.Data(port)
                    GasDataHist(i, 0).FullScale = FullScale.Read.Data(port)
                    GasDataHist(i, 0).Ratio = -101
                    GasDataHist(i, 0).Digit = Digit.Read.Data(port)
                    GasDataHist(i, 0).point = Point.Read.Point(port)
                    GasDataHist(i, 0).unit = g_ClsOther.CodeUnitStr(Unit.Read.Data(port))

                    GasDataHist(i, 0).Warn = cmdA7(port).R.Warning.Value
                    GasDataHist(i, 0).Alarm = cmdA7(port).R.Alarm.Value
                    GasDataHist(i, 0).AlarmH = cmdA7(port).R.AlarmH.Value
                    ' Applied holds the calibration gas density configured for that sensor port.
                    GasDataHist(i, 0).Applied = AutoCALDensity.Read.SensorValue(port)
                Else
                    GasDataHist(i, 0).GasName = ""
                    GasDataHist(i, 0).FullScale = -101
                    GasDataHist(i, 0).Ratio = -101
                    GasDataHist(i, 0).Digit = -101
                    GasDataHist(i, 0).point = -101
                    GasDataHist(i, 0).unit = ""

                    GasDataHist(i, 0).Warn = -101
                    GasDataHist(i, 0).Alarm = -101
                    GasDataHist(i, 0).AlarmH = -101
                    GasDataHist(i, 0).Applied = -101
                End If
                ' LunchBreak is set to 0 here rather than to the -101 sentinel that
                ' ClearHistBuffer leaves.
                GasDataHist(i, 0).LunchBreak = 0 'Lunch
                GasDataHist(i, 0).IR_Hi_Chg = -101
                GasDataHist(i, 0).IR_Hi_FullScale = -101
                GasDataHist(i, 0).IR_Hi_Point = -101
                GasDataHist(i, 0).IR_Hi_Unit = ""
            Next i
        Catch ex As Exception
            ' The exception is only logged. mCount is already 1, so a failure partway leaves a
            ' partly filled column 0 that still counts as one record.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub

#End Region
#Region "Event"
    ''' <summary>
    ''' Places an event number for gas GasNo (0 to 3) into a row of GasEvents and returns that row's
    ''' index. Rows 0 to mEventCount - 1 are searched for the first one with the same Dates whose
    ''' column for this gas is still -101. For example, a gas 0 event at 10:00 creates row 0. A gas
    ''' 1 event at 10:00 then fills Gas2Event of row 0. A second gas 0 event at 10:00 finds
    ''' Gas1Event taken and appends row 1.
    ''' </summary>
    Private Function AddEvents(ByVal GasNo As Integer, ByVal Dates As Date, ByVal EventNo As Long, ByVal BaseDate As Date, ByVal CommonDat As String) As Integer
        Dim ii As Integer
        Dim idx As Integer = -1

        Select Case GasNo
            Case 0
                For ii = 0 To mEventCount - 1
                    If GasEvents(ii).Dates = Dates Then
                        If GasEvents(ii).Gas1Event = -101 Then
                            idx = ii
                            Exit For
                        End If
                    End If
                Next ii
            Case 1
                For ii = 0 To mEventCount - 1
                    If GasEvents(ii).Dates = Dates Then
                        If GasEvents(ii).Gas2Event = -101 Then
                            idx = ii
                            Exit For
                        End If
                    End If
                Next ii
            Case 2
                For ii = 0 To mEventCount - 1
                    If GasEvents(ii).Dates = Dates Then
                        If GasEvents(ii).Gas3Event = -101 Then
                            idx = ii
                            Exit For
                        End If
                    End If
                Next ii
            Case 3
                For ii = 0 To mEventCount - 1
                    If GasEvents(ii).Dates = Dates Then
                        If GasEvents(ii).Gas4Event = -101 Then
                            idx = ii
                            Exit For
                        End If
                    End If
                Next ii
        End Select

        ' A new row needs all four gas columns set to -101 so that later calls for the other gases
        ' can find and share it. GasEvents must have room at index mEventCount, because nothing
        ' here checks the bound.
        If idx < 0 Then
            idx = mEventCount
            GasEvents(idx).Gas1Event = -101
            GasEvents(idx).Gas2Event = -101
            GasEvents(idx).Gas3Event = -101
            GasEvents(idx).Gas4Event = -101
            mEventCount = mEventCount + 1
        End If

        ' For a GasNo outside 0 to 3 the search above finds nothing, so a row is appended whose
        ' gas columns all stay -101.
        Select Case GasNo
            Case 0
                GasEvents(idx).Gas1Event = EventNo
            Case 1
                GasEvents(idx).Gas2Event = EventNo
            Case 2
                GasEvents(idx).Gas3Event = EventNo
            Case 3
                GasEvents(idx).Gas4Event = EventNo
        End Select
        ' Dates, BaseDate and CommonData are overwritten on every call. On a shared row, the last
        ' gas written decides BaseDate and CommonData.
        GasEvents(idx).Dates = Dates
        GasEvents(idx).BaseDate = BaseDate
        GasEvents(idx).CommonData = CommonDat
        Return idx
    End Function
#End Region

#End Region


End Class
