' Resets and fills the device's in-memory buffers for settings, history, header, bump results and
' events. Values that are absent or unset are marked with -101 (or "" for text), and dates with
' 1/1/1900. setHeaderBuffer and setHistBuffer read each channel through ch2port and fill only
' channels that map to a port; unmapped channels get the sentinels. setHistBuffer clears the
' history table first and then fills column 0 only, and setBumpBuffer later writes bump results
' into that same column. AddEvents builds GasEvents and grows the shared mEventCount, which
' ClearHeaderBuffer and setHeaderBuffer reset to zero.
Option Strict Off
Option Explicit On

Imports DockingE2.BaseCommunication

Partial Public Class GX6100
	Inherits BaseDevice
	
	''' <summary>
	''' Empties every setting slot up to UBound and sets the stored setting count back to zero, so a
	''' later reader sees no settings.
	''' </summary>
	Private Sub ClearSettingBuffer()
        Dim i As Integer
		mSettingCnt = 0
		For i = 0 To UBound(SettingDatas)
			With SettingDatas(i)
				.SeqNo = 0
				.ChangeDate = #1/1/1900#
                ' CStr(0) stores the text "0", not an empty string.
                .Pno = CStr(0)
				.SettingData = ""
			End With
		Next 
	End Sub
	
	''' <summary>
	''' Puts the sentinels into gas rows 0 to 5 of GasDataHist for time columns 0 up to
	''' UBound(GasDataHist, 2) minus one, and sets the history record count to zero.
	''' </summary>
	Private Sub ClearHistBuffer()
        Dim i As Integer
        Dim g As Integer
		mCount = 0
		For i = 0 To UBound(GasDataHist, 2) - 1
			For g = 0 To 5
				With GasDataHist(g, i)
					.SeqNo = -1
					.After = -101.0#
					.Before = -101.0#
					.BumpJudge = 0
                    .Enabled = False
                    .Warn = -101.0#
                    .Alarm = -101.0#
                    .AlarmH = -101.0#
					.Applied = -101.0#
                    .AppliedZero = -101.0#
					.JudgeZero = -101
					.BeforeZero = -101.0#
					.AfterZero = -101.0#
					.point = -101
					.Digit = -101.0#
                    .FullScale = -101.0#
                    .GasName = ""
                    .unit = ""
                    .Ratio = -101.0#
                    .LunchBreak = -101
                    .IR_Hi_Chg = -101.0#
                    .IR_Hi_FullScale = -101.0#
                    .IR_Hi_Point = -101
                    ' The text sentinel here is "-101", whereas setHistBuffer and the header
                    ' buffers use "".
                    .IR_Hi_Unit = CStr(-101)
				End With
			Next 
		Next 
	End Sub
	
	''' <summary>
	''' Returns the header, the per-channel gas list, the per-channel time counters and the event
	''' counters to their unset state. Unlike setHeaderBuffer, it leaves LogNo at 0 instead of -1.
	''' </summary>
	Private Sub ClearHeaderBuffer()
		With GasBase
			.LogNo = 0
			.Names = ""
			.Dates = #1/1/1900#
			.Last = #1/1/1900#
			' The identifiers are passed through g_ClsOther.ChkNulls with fixed widths of 20 for
			' the serial number and 16 for the station and user IDs.
			.SerialNo = g_ClsOther.ChkNulls(" ", 20)
			.StationID = g_ClsOther.ChkNulls(" ", 16)
			.UserID = g_ClsOther.ChkNulls(" ", 16)
			.FolderID = ""
			.Interval = 0
			.Sampling = 0
			.BarHole = False
			.Dcount = 0
			.LunchBreak = 0
			.LEL_lo = 0
			.LEL_hi = 0
			.ppm_lo = 0
			.ppm_hi = 0
			.vol_lo = 0
			.vol_hi = 0
		End With
        Dim i As Integer
        For i = 0 To GasLists.Length - 1
            With GasLists(i)
                .Names = ""
                .FullScale = -101.0#
                .Upper_Limit = -101.0#
                .Digit = -101.0#
                .Points = -101
                .Units = ""
                .Avr = -101.0#
                .Max = -101.0#
                .Min = -101.0#
                .MaxDate = #1/1/1900#
                .MinDate = #1/1/1900#
                .Enabled = False

                .Warning = -101.0#
                .Alarm = -101.0#
                .Stel = -101.0#
                .Twa = -101.0#
                .Ratio = -101.0#

                .IR_Hi_Chg = -101.0#
                .IR_Hi_FullScale = -101.0#
                .IR_Hi_Point = -101
                .IR_Hi_Unit = ""
            End With
            TimeCount(i) = 0
        Next

        cntEvent = 0
        curDate = #1/1/1900#
        mUnitEventCount = 0
        mEventCount = 0

	End Sub

    ''' <summary>
    ''' Builds a fresh header from live device reads: the timestamps are set to Now, and the serial
    ''' number and trend interval are read from the device.
    ''' </summary>
    Friend Overrides Sub setHeaderBuffer()
        Dim i As Integer
        Dim port As Integer


        With GasBase
            .LogNo = -1
            .Names = ""
            .Dates = Now
            .Last = Now
            .SerialNo = SerialNumber.Read
            .StationID = Station
            .UserID = User
            .FolderID = ""
            .Interval = IntervalTrendCycle.Read
            .Sampling = 0
            .BarHole = False
            .Dcount = 0
            .LunchBreak = 0
            .LEL_lo = 0
            .LEL_hi = 0
            .ppm_lo = 0
            .ppm_hi = 0
            .vol_lo = 0
            .vol_hi = 0
        End With
        ' Each gas-list index is a channel. ch2port returns -1 when the channel has no port, and
        ' such a channel is disabled and filled with sentinels.
        For i = 0 To (GasLists.Length) - 1
            port = ch2port(i)
            If port <> -1 Then
                With GasLists(i)
                    .Names = Name.Read.Data(port)
                    .FullScale = FullScale.Read.Data(port)
                    .Digit = Digit.Read.Data(port)
                    .Points = Point.Read.Point(port)
                    ' Unit.Read gives a numeric unit code, and CodeUnitStr turns it into the unit
                    ' text that is stored.
                    .Units = g_ClsOther.CodeUnitStr(CInt(Unit.Read.Data(port)))
                    .Warning = Me(port).R.Warning.Value
                    .Alarm = Me(port).R.Alarm.Value
                    .AlarmH = Me(port).R.AlarmH.Value
                    .Stel = Me(port).R.Stel.Value
                    .Twa = Me(port).R.Twa.Value
                    .Enabled = True
                End With
            Else
                With GasLists(i)
                    .Names = ""
                    .FullScale = -101.0#
                    .Digit = -101.0#
                    .Points = -101
                    .Units = ""
                    .Warning = -101.0#
                    .Alarm = -101.0#
                    .AlarmH = -101.0#
                    .Stel = -101.0#
                    .Twa = -101.0#
                    .Enabled = False
                End With
            End If

            ' Statistics and IR high-range fields are reset for every channel, mapped or not,
            ' because this method does not compute them.
            With GasLists(i)
                .Avr = -101.0#
                .Max = -101.0#
                .Min = -101.0#
                .MaxDate = #1/1/1900#
                .MinDate = #1/1/1900#

                .IR_Hi_Chg = -101.0#
                .IR_Hi_FullScale = -101.0#
                .IR_Hi_Point = -101
                .IR_Hi_Unit = ""

            End With
            TimeCount(i) = 0
        Next i
        ' Resetting the event counters means AddEvents starts filling GasEvents again from row 0.
        cntEvent = 0
        curDate = #1/1/1900#
        mUnitEventCount = 0
        mEventCount = 0
    End Sub

    ''' <summary>
    ''' Stores one bump-test result in history column 0, in the row given by the channel's port. A
    ''' channel without a port is ignored. CInt rounds half to even, so a judge of 1.5 becomes 2 and
    ''' 2.5 also becomes 2.
    ''' </summary>
    Friend Overrides Sub setBumpBuffer(ByVal gasNo As Short, ByVal after_result As Single, ByVal before_concentration As Single, ByVal judge As Single)
        Dim port As Integer
        port = ch2port(gasNo)
        If port <> -1 Then
            GasDataHist(port, 0).After = after_result
            GasDataHist(port, 0).Before = before_concentration
            GasDataHist(port, 0).BumpJudge = CInt(judge)
        End If
    End Sub

    ''' <summary>
    ''' Replaces the history with a single record at the given date. mCount = 1 tells readers that
    ''' only column 0 is valid.
    ''' </summary>
    Friend Overrides Sub setHistBuffer(ByVal dates As Date)
        Dim i As Short
        Dim port As Integer
        Try
            ClearHistBuffer()
            mDates(0) = dates
            mCount = 1

            ' The loop covers m_SensorDataCount channels and writes row i, the channel index.
            ' Applied holds the auto-calibration density read for the port.
            For i = 0 To m_SensorDataCount - 1
                port = ch2port(i)
                If port <> -1 Then
                    With GasDataHist(i, 0)
                        .GasName = CStr(Name.Read.Data(port))
                        .FullScale = CSng(FullScale.Read.Data(port))
                        .Ratio = -101.0#
                        .Digit = CSng(Digit.Read.Data(port))
                        .point = CInt(Point.Read.Point(port))
                        .unit = CStr(g_ClsOther.CodeUnitStr(CInt(Unit.Read.Data(port))))
                        .Warn = Me(port).R.Warning.Value
                        .Alarm = Me(port).R.Alarm.Value
                        .AlarmH = Me(port).R.AlarmH.Value
                        .Applied = CSng(AutoCALDensity.Read.SensorValue(port))
                    End With
                Else
                    With GasDataHist(i, 0)
                        .GasName = ""
                        .FullScale = -101.0#
                        .Ratio = -101.0#
                        .Digit = -101.0#
                        .point = -101
                        .unit = ""
                        .Warn = -101.0#
                        .Alarm = -101.0#
                        .AlarmH = -101.0#
                        .Applied = -101.0#
                    End With
                End If

                With GasDataHist(i, 0)
                    .LunchBreak = 0

                    .IR_Hi_Chg = -101.0#
                    .IR_Hi_FullScale = -101.0#
                    .IR_Hi_Point = -101
                    .IR_Hi_Unit = ""
                End With

            Next
        Catch ex As Exception
            ' Any exception is logged with its stack trace and then swallowed. Rows filled before
            ' the failure keep their values, and later rows keep the sentinels from
            ' ClearHistBuffer.
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

	''' <summary>
	''' Merges events by timestamp. Events from different gases at the same Dates share one
	''' GasEvents row, with one slot per gas (GasNo 0 to 3). Example: gas 0 at time T creates row 0,
	''' and gas 1 at T fills row 0's Gas2Event. A second gas 0 event at T finds Gas1Event already
	''' taken, so it appends row 1. The method returns the row used.
	''' </summary>
	Private Function AddEvents(ByVal GasNo As Integer, ByVal Dates As Date, ByVal EventNo As Int64, ByVal BaseDate As Date, ByVal CommonDat As String) As Integer
		Dim i As Integer
        Dim j, k, l As Integer
        Dim index As Integer = -1

		' A slot still holding -101 is free. The search stops at the first row with a matching
		' date and a free slot for this gas.
		Select Case GasNo
			Case 0
                For i = 0 To mEventCount - 1
                    If GasEvents(i).Dates = Dates AndAlso GasEvents(i).Gas1Event = -101 Then
                        index = i
                        Exit For
                    End If
                Next
			Case 1
                For j = 0 To mEventCount - 1
                    If GasEvents(j).Dates = Dates AndAlso GasEvents(j).Gas2Event = -101 Then
                        index = j
                        Exit For
                    End If
                Next
            Case 2
                For k = 0 To mEventCount - 1
                    If GasEvents(k).Dates = Dates AndAlso GasEvents(k).Gas3Event = -101 Then
                        index = k
                        Exit For
                    End If
                Next
            Case 3
                For l = 0 To mEventCount - 1
                    If GasEvents(l).Dates = Dates AndAlso GasEvents(l).Gas4Event = -101 Then
                        index = l
                        Exit For
                    End If
                Next
        End Select

        ' When no row matches, a new row is appended at mEventCount with all four slots set to
        ' -101. For a GasNo outside 0 to 3 there is no search, so a row is always appended and no
        ' gas slot is set.
        If index < 0 Then
            index = CInt(mEventCount)
            GasEvents(index).Gas1Event = -101
            GasEvents(index).Gas2Event = -101
            GasEvents(index).Gas3Event = -101
            GasEvents(index).Gas4Event = -101
            mEventCount = mEventCount + 1
        End If
        Select Case GasNo
            Case 0
                ' CInt throws an OverflowException if EventNo is outside the Integer range.
                GasEvents(index).Gas1Event = CInt(EventNo)
            Case 1
                GasEvents(index).Gas2Event = CInt(EventNo)
            Case 2
                GasEvents(index).Gas3Event = CInt(EventNo)
            Case 3
                GasEvents(index).Gas4Event = CInt(EventNo)
        End Select
        ' Dates, BaseDate and CommonData are overwritten on every call, so the last event merged
        ' into a row decides the row's base date and common data.
        GasEvents(index).Dates = Dates
        GasEvents(index).BaseDate = BaseDate
        GasEvents(index).CommonData = CommonDat

		AddEvents = index
	End Function
	
End Class
