' Reads and writes a NineK device's per-channel SW and BW settings, last calibration and bump
' records, bump interval, reminder and check-method flags, notice settings and maintenance dates.
' Each command method sends one two-letter command with an R or W flag through
' MakeCmdStrAndSendCmdStr, and the reply text comes back in mRead with its data starting at offset
' 10. Data is read either as fixed-width characters or by dropping the last four characters and
' splitting on commas. Results go into shared fields such as m_SW, m_SO, m_BO, m_BW, m_MR and
' m_MainteDate, which the properties expose, and LastBumpRead copies from m_SO when its own
' command fails. The methods return 0 on success and -9 on any exception, the echo-checked writes
' return -5 after their retries run out, and all except LastBumpRead return a nonzero send result
' unchanged.
Imports DockingE2.BaseCommunication
Imports System.Management
Imports JRO

Partial Public Class NineK
    Inherits BaseDevice

    ''' <summary>
    ''' SW cmd data
    ''' </summary>
    Public Function SWRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Const msEndCmd As String = "SW", mRWCmd As String = "R"
            Dim mPara As String = "", mRead As String = ""

            Dim mReturn As Integer
            ' A nonzero send result is returned unchanged, and m_SW keeps its previous contents.
            mReturn = MakeCmdStrAndSendCmdStr(msEndCmd, mRWCmd, mPara, EOT, mRead, 10, "02")

            If mReturn <> 0 Then
                SWRead = mReturn
                Exit Function
            End If

            ' The reply holds one digit per channel starting at offset 10, so with seven channels
            ' characters 10 to 16 are read. A non-digit makes CInt throw and the method returns
            ' -9, with the earlier channels already overwritten.
            For i As Integer = 0 To SensorCmd7Count - 1
                m_SW.R.Ch(i) = CInt(mRead.Substring(10 + i, 1))
            Next

            SWRead = 0

        Catch ex As Exception
            SWRead = -9
        End Try
    End Function

    Public Function SWWrite(ByVal sensorPlusOne() As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Const msEndCmd As String = "SW", mRWCmd As String = "W"
            Dim mPara As String = "", mRead As String = ""

            Dim mhead As String = "", mkuguri As String = ""
            ' Sent as comma-separated values, so {1,0,2} becomes "1,0,2". The reply below echoes
            ' the same comma-separated text. sensorPlusOne needs at least
            ' SensorCmd7Count entries, or the call returns -9.
            For i As Integer = 0 To SensorCmd7Count - 1
                ' mkuguri is empty for the first channel and a comma after that, so separators
                ' appear only between values.
                mPara &= mkuguri & sensorPlusOne(i)
                mkuguri = ","
            Next

            Dim mReturn As Integer
            ' Unlike the BK, BJ, BL and MR writes, this write has no echo comparison or retry.
            mReturn = MakeCmdStrAndSendCmdStr(msEndCmd, mRWCmd, mPara, EOT, mRead, 10, "02")

            If mReturn <> 0 Then
                SWWrite = mReturn
                Exit Function
            End If

            For i As Integer = 0 To SensorCmd7Count - 1
                ' The echo is cut to exactly mPara.Length characters from offset 10 before
                ' splitting, so trailing reply bytes never join the last value. For example,
                ' "1,0,2" is five characters and yields 1, 0 and 2. m_SW is refreshed from the
                ' device's echo rather than from sensorPlusOne.
                m_SW.R.Ch(i) = CInt(mRead.Substring(10, mPara.Length).Split(","c)(i))
            Next

            SWWrite = 0

        Catch ex As Exception
            SWWrite = -9
        End Try
    End Function

    ''' <summary>
    ''' SO cmd data
    ''' </summary>
    Public Property cmdSO() As ResponseSBO
        Get
            ' LastBumpRead also reads m_SO and copies it into m_BO when the BO command fails.
            cmdSO = m_SO
        End Get
        Set(ByVal value As ResponseSBO)
            m_SO = value
        End Set
    End Property
    ''' <summary>
    ''' last calibration reading
    ''' </summary>
    Public Overrides Function LastCalibrationRead() As Integer
        Try

            m_CommTimeOut = g_Setting.TimeOutA
            Const msEndCmd As String = "SO", mRWCmd As String = "R"
            Dim mPara As String = "", mRead As String = ""

            Dim mReturn As Integer
            mReturn = MakeCmdStrAndSendCmdStr(msEndCmd, mRWCmd, mPara, EOT, mRead, 10, "02")

            If mReturn <> 0 Then
                LastCalibrationRead = mReturn
                Exit Function
            End If

            ' Dropping the last four characters removes the reply's trailing bytes, so the final
            ' split field holds only data.
            mRead = Mid(mRead, 1, Len(mRead) - 4)

            ' Fields 0 and 1 come before the channel data. After them each channel takes three
            ' fields: a date, a before value and an after value.
            Dim mSplitData As Array = Split(mRead, ",")

            Dim sb As Integer
            sb = 3

            For i As Integer = 0 To 6
                ' Channel i's fields start at i*3+2, so channel 0 uses fields 2 to 4 and channel 6
                ' uses fields 20 to 22. A reply with fewer than 23 fields throws and returns -9,
                ' with earlier channels already overwritten.
                m_SO.R.Ch(i).Dates = yyMMddHHmmss2DateTime(mSplitData(i * sb + 2))
                ' Each value field begins with a one-character range code followed by the reading,
                ' so a field "A123" gives RangeStr "A" and Data "123".
                m_SO.R.Ch(i).Before.RangeStr = Mid(mSplitData(i * sb + 3), 1, 1)
                m_SO.R.Ch(i).Before.Data = Mid(mSplitData(i * sb + 3), 2)
                m_SO.R.Ch(i).After.RangeStr = Mid(mSplitData(i * sb + 4), 1, 1)
                m_SO.R.Ch(i).After.Data = Mid(mSplitData(i * sb + 4), 2)
            Next

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' bump Interval time reading
    ''' </summary>
    Public Overrides Function BumpIntervalRead() As Integer
        Try
            ' Read is reset before sending, so a failed send or a value-less reply leaves it at 0
            ' instead of an old value.
            m_BumpInterval.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Const msEndCmd As String = "BK", mRWCmd As String = "R"
            Dim mPara As String = "", mRead As String = ""

            Dim mReturn As Integer
            mReturn = MakeCmdStrAndSendCmdStr(msEndCmd, mRWCmd, mPara, EOT, mRead, 10, "02")

            If mReturn <> 0 Then
                BumpIntervalRead = mReturn
                Exit Function
            End If

            ' A Chr(6) at offset 10 means the reply carries no value, so Read stays 0 and the
            ' method still returns 0. Otherwise four hex characters are parsed, so "005A" gives
            ' 90.
            If mRead.Substring(10, 1) <> Chr(6) Then
                m_BumpInterval.Read = CInt("&H" & mRead.Substring(10, 4))
            End If
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' bump interval writed
    ''' </summary>
    ''' <param name="calibrationPeriod">time</param>
    Public Function BumpIntervalWrite(ByVal calibrationPeriod As Integer) As Integer
        Try

            m_CommTimeOut = g_Setting.TimeOutA
            Const msEndCmd As String = "BK", mRWCmd As String = "W"

            ' The period is sent as uppercase hex padded to four digits, so 90 becomes "005A".
            ' Values from 0 to 65535 fit in those four digits.
            Dim mPara As String = Hex(calibrationPeriod).PadLeft(4, "0"c), mRead As String = ""
            Dim mReturn As Integer

            ' i1 counts sends. The loop ends on a matching echo or once i1 exceeds MaxRetry, so at
            ' most MaxRetry + 1 sends happen; with MaxRetry 3, four attempts are made before -5 is
            ' returned.
            Dim i1 As Integer = 1
            Do
                mReturn = MakeCmdStrAndSendCmdStr(msEndCmd, mRWCmd, mPara, EOT, mRead, 10, "02")

                If mReturn <> 0 Then
                    BumpIntervalWrite = mReturn
                    Exit Function
                End If

                ' The device echoes the written value at offset 10. On a mismatch the same command
                ' is sent again.
                If mPara = mRead.Substring(10, mPara.Length) Then
                    Exit Do
                End If

                If i1 > g_Setting.MaxRetry Then
                    BumpIntervalWrite = -5
                    Exit Function
                End If
                i1 += 1
            Loop

            ' Read is refreshed from the confirmed echo, so it matches the value the device
            ' returned.
            m_BumpInterval.Read = CInt("&H" & mRead.Substring(10, 4))
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' bump notice disabled/enabled information
    ''' </summary>
    Public ReadOnly Property BumpReminder() As StructureCommandResponse4
        Get
            BumpReminder = m_BumpReminder
        End Get
    End Property

    ''' <summary>
    ''' bump notice disabled/enabled reading
    ''' </summary>
    Public Function BumpReminderRead() As Integer
        Try
            ' Read is cleared first, so any early exit leaves it at 0.
            m_BumpReminder.Read = 0

            m_CommTimeOut = g_Setting.TimeOutA
            Const msEndCmd As String = "BJ", mRWCmd As String = "R"
            Dim mPara As String = "", mRead As String = ""

            Dim mReturn As Integer
            mReturn = MakeCmdStrAndSendCmdStr(msEndCmd, mRWCmd, mPara, EOT, mRead, 10, "02")

            If mReturn <> 0 Then
                BumpReminderRead = mReturn
                Exit Function
            End If

            ' The same Chr(6) rule applies as in BumpIntervalRead. Otherwise the single character
            ' at offset 10 is the flag.
            If mRead.Substring(10, 1) <> Chr(6) Then
                m_BumpReminder.Read = CInt(mRead.Substring(10, 1))
            End If

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' bump reminder writed
    ''' </summary>
    ''' <param name="isOn">reminder</param>
    Public Function BumpReminderWrite(ByVal isOn As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Const msEndCmd As String = "BJ", mRWCmd As String = "W"

            ' isOn is converted implicitly from Integer to String, so 1 becomes "1". Only one
            ' reply character is parsed back after the echo matches, so only single-digit values
            ' round-trip.
            Dim mPara As String = isOn, mRead As String = ""
            Dim mReturn As Integer

            Dim i1 As Integer = 1
            Do
                mReturn = MakeCmdStrAndSendCmdStr(msEndCmd, mRWCmd, mPara, EOT, mRead, 10, "02")

                If mReturn <> 0 Then
                    BumpReminderWrite = mReturn
                    Exit Function
                End If

                ' Retry rules are the same as in BumpIntervalWrite: at most MaxRetry + 1 sends,
                ' then -5.
                If mPara = mRead.Substring(10, mPara.Length) Then
                    Exit Do
                End If

                If i1 > g_Setting.MaxRetry Then
                    BumpReminderWrite = -5
                    Exit Function
                End If
                i1 += 1
            Loop

            m_BumpReminder.Read = CInt(mRead.Substring(10, 1))
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function


    ''' <summary>
    ''' The value=0;Every operation cycle  Value=1;Time sequence method
    ''' </summary>
    Public ReadOnly Property BumpPeriodCheckMethod() As StructureCommandResponse4
        Get
            BumpPeriodCheckMethod = m_BumpPeriodCheckMethod
        End Get
    End Property

    ''' <summary>
    '''check reading
    ''' </summary>
    Public Function BumpPeriodCheckMethodRead() As Integer
        Try
            ' Read is cleared first so that a failed read reports 0.
            m_BumpPeriodCheckMethod.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Const msEndCmd As String = "BL", mRWCmd As String = "R"
            Dim mPara As String = "", mRead As String = ""

            Dim mReturn As Integer
            mReturn = MakeCmdStrAndSendCmdStr(msEndCmd, mRWCmd, mPara, EOT, mRead, 10, "02")

            If mReturn <> 0 Then
                BumpPeriodCheckMethodRead = mReturn
                Exit Function
            End If

            If mRead.Substring(10, 1) <> Chr(6) Then
                ' Only one character is converted, so the method value is a single digit. A blank
                ' character becomes an empty string after Trim, and CInt then throws, giving -9.
                m_BumpPeriodCheckMethod.Read = CInt(mRead.Substring(10, 1).Trim)
            End If

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    '''check  writed
    ''' </summary>
    ''' <param name="checkMethod">check </param>
    Public Function BumpPeriodCheckMethodWrite(ByVal checkMethod As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Const msEndCmd As String = "BL", mRWCmd As String = "W"

            ' checkMethod is sent as its decimal text, and the same send-and-verify loop as
            ' BumpReminderWrite follows.
            Dim mPara As String = checkMethod, mRead As String = ""
            Dim mReturn As Integer

            Dim i1 As Integer = 1
            Do
                mReturn = MakeCmdStrAndSendCmdStr(msEndCmd, mRWCmd, mPara, EOT, mRead, 10, "02")

                If mReturn <> 0 Then
                    BumpPeriodCheckMethodWrite = mReturn
                    Exit Function
                End If

                If mPara = mRead.Substring(10, mPara.Length) Then
                    Exit Do
                End If

                If i1 > g_Setting.MaxRetry Then
                    BumpPeriodCheckMethodWrite = -5
                    Exit Function
                End If
                i1 += 1
            Loop

            m_BumpPeriodCheckMethod.Read = CInt(mRead.Substring(10, 1).Trim)
            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' BW cmd data
    ''' </summary>
    Public Property cmdBW() As ResponseByteChCmd
        Get
            cmdBW = m_BW
        End Get
        Set(ByVal value As ResponseByteChCmd)
            m_BW = value
        End Set
    End Property

    Public Function BWRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Const msEndCmd As String = "BW", mRWCmd As String = "R"
            Dim mPara As String = "", mRead As String = ""

            Dim mReturn As Integer
            ' The reply layout is the same as SW: one digit per channel from offset 10, stored
            ' into m_BW.
            mReturn = MakeCmdStrAndSendCmdStr(msEndCmd, mRWCmd, mPara, EOT, mRead, 10, "02")

            If mReturn <> 0 Then
                BWRead = mReturn
                Exit Function
            End If

            For i As Integer = 0 To SensorCmd7Count - 1
                m_BW.R.Ch(i) = CInt(mRead.Substring(10 + i, 1))
            Next

            BWRead = 0

        Catch ex As Exception
            BWRead = -9
        End Try
    End Function

    Public Function BWWrite(ByVal sensorPlusOne() As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Const msEndCmd As String = "BW", mRWCmd As String = "W"
            Dim mPara As String = "", mRead As String = ""

            Dim mhead As String = "", mkuguri As String = ""
            For i As Integer = 0 To SensorCmd7Count - 1
                ' The list is built exactly as in SWWrite, so {2,0,1} gives "2,0,1".
                mPara &= mkuguri & sensorPlusOne(i)
                mkuguri = ","
            Next

            Dim mReturn As Integer
            mReturn = MakeCmdStrAndSendCmdStr(msEndCmd, mRWCmd, mPara, EOT, mRead, 10, "02")

            If mReturn <> 0 Then
                BWWrite = mReturn
                Exit Function
            End If

            For i As Integer = 0 To SensorCmd7Count - 1
                ' m_BW is filled from the echo, cut to mPara.Length characters at offset 10. No
                ' retry happens if the echo differs from what was sent.
                m_BW.R.Ch(i) = CInt(mRead.Substring(10, mPara.Length).Split(","c)(i))
            Next

            BWWrite = 0

        Catch ex As Exception
            BWWrite = -9
        End Try
    End Function

    ''' <summary>
    ''' BO cmd data
    ''' </summary>
    Public Property cmdBO() As ResponseSBO
        Get
            cmdBO = m_BO
        End Get
        Set(ByVal value As ResponseSBO)
            m_BO = value
        End Set
    End Property

    ''' <summary>
    ''' last bump reading
    ''' </summary>
    Public Overrides Function LastBumpRead() As Integer
        Try

            m_CommTimeOut = g_Setting.TimeOutA
            Const msEndCmd As String = "BO", mRWCmd As String = "R"
            Dim mPara As String = "", mRead As String = ""

            Dim mReturn As Integer
            mReturn = MakeCmdStrAndSendCmdStr(msEndCmd, mRWCmd, mPara, EOT, mRead, 10, "02")

            mRead = Mid(mRead, 1, Len(mRead) - 4)
            Dim mSplitData As Array = Split(mRead, ",")

            ' When the BO command fails, the records are copied field by field from m_SO. They
            ' then mirror whatever LastCalibrationRead last parsed, and the method still returns
            ' 0.
            If mReturn <> 0 Then
                For i As Integer = 0 To 6
                    m_BO.R.Ch(i).Dates = m_SO.R.Ch(i).Dates
                    m_BO.R.Ch(i).Before.RangeStr = m_SO.R.Ch(i).Before.RangeStr
                    m_BO.R.Ch(i).Before.Data = m_SO.R.Ch(i).Before.Data
                    m_BO.R.Ch(i).After.RangeStr = m_SO.R.Ch(i).After.RangeStr
                    m_BO.R.Ch(i).After.Data = m_SO.R.Ch(i).After.Data
                Next
            Else
                Dim sb As Integer = 3

                For i As Integer = 0 To 6
                    ' The layout is the same as the SO reply: channel i uses fields i*3+2 to
                    ' i*3+4, with the date first and then the before and after values, each led by
                    ' a one-character range code.
                    m_BO.R.Ch(i).Dates = yyMMddHHmmss2DateTime(mSplitData(i * sb + 2))
                    m_BO.R.Ch(i).Before.RangeStr = Mid(mSplitData(i * sb + 3), 1, 1)
                    m_BO.R.Ch(i).Before.Data = Mid(mSplitData(i * sb + 3), 2)
                    m_BO.R.Ch(i).After.RangeStr = Mid(mSplitData(i * sb + 4), 1, 1)
                    m_BO.R.Ch(i).After.Data = Mid(mSplitData(i * sb + 4), 2)
                Next

            End If

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' MR cmd data
    ''' </summary>
    Public Property cmdMR() As ResponseMR
        Get
            cmdMR = m_MR
        End Get
        Set(ByVal value As ResponseMR)
            m_MR = value
        End Set
    End Property

    ''' <summary>
    ''' notice reading
    ''' </summary>
    Public Function NoticeRead() As Integer
        Try
            ' m_MR is replaced with a new object, and its OnOff array is sized to seven entries
            ' (indices 0 to 6) before sending, so a failed read does not leave old notice values.
            m_MR = New ResponseMR
            ReDim m_MR.R.OnOff.Ch(6)
            m_CommTimeOut = g_Setting.TimeOutA
            Const msEndCmd As String = "MR", mRWCmd As String = "R"
            Dim mPara As String = "", mRead As String = ""

            Dim mReturn As Integer
            mReturn = MakeCmdStrAndSendCmdStr(msEndCmd, mRWCmd, mPara, EOT, mRead, 10, "02")

            If mReturn <> 0 Then
                NoticeRead = mReturn
                Exit Function
            End If

            mRead = Mid(mRead, 1, Len(mRead) - 4)
            Dim mSplitData As Array = Split(mRead, ",")

            ' Field 2 is the day count in hex, so "001E" gives 30. Fields 3 and 4 are single
            ' numbers, and field 5 is a string with one digit per channel.
            m_MR.R.Days = CUInt("&H" & mSplitData(2))
            m_MR.R.Disp = CType(mSplitData(3), Byte)
            m_MR.R.PastDueAct = CType(mSplitData(4), Byte)

            For i As Integer = 0 To m_MR.R.OnOff.Ch.Length - 1
                ' Mid is 1-based, so channel i reads character i + 1 of field 5. For example,
                ' "1101001" sets channel 0 to 1 and channel 2 to 0.
                m_MR.R.OnOff.Ch(i) = CType(Mid(mSplitData(5), i + 1, 1), Byte)
            Next

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function

    ''' <summary>
    ''' notice writed
    ''' </summary>
    ''' <param name="Dat">notice value</param>
    Public Function NoticeWrite(ByVal Dat As ResponseMR) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Const msEndCmd As String = "MR", mRWCmd As String = "W"
            Dim mPara As String = "", mRead As String = ""
            ' The parameter follows the read layout without the two leading fields: Days as four
            ' uppercase hex digits, then Disp, PastDueAct and the OnOff digits run together. Days
            ' 30, Disp 1, PastDueAct 0 and seven flags give "001E,1,0,1101001".
            mPara &= Dat.R.Days.ToString("X4") & ","
            mPara &= Dat.R.Disp & ","
            mPara &= Dat.R.PastDueAct & ","

            For i As Integer = 0 To Dat.R.OnOff.Ch.Length - 1
                mPara &= Dat.R.OnOff.Ch(i)
            Next

            Dim mReturn As Integer
            Dim i1 As Integer = 1
            Do
                ' The loop sends up to MaxRetry + 1 times until the echo at offset 10 matches
                ' mPara in full, and returns -5 otherwise.
                mReturn = MakeCmdStrAndSendCmdStr(msEndCmd, mRWCmd, mPara, EOT, mRead, 10, "02")

                If mReturn <> 0 Then
                    NoticeWrite = mReturn
                    Exit Function
                End If

                If mPara = mRead.Substring(10, mPara.Length) Then
                    Exit Do
                End If

                If i1 > g_Setting.MaxRetry Then
                    NoticeWrite = -5
                    Exit Function
                End If
                i1 += 1
            Loop

            mRead = Mid(mRead, 1, Len(mRead) - 4)
            Dim mSplitData As Array = Split(mRead, ",")

            ' The echo is parsed into m_MR, not into Dat. The loop below uses the length of
            ' m_MR.R.OnOff.Ch, so that array must already be sized, as NoticeRead sizes it. If the
            ' array is Nothing, the loop throws and -9 is returned after the device has echoed the
            ' write.
            m_MR.R.Days = CUInt("&H" & mSplitData(2))
            m_MR.R.Disp = CType(mSplitData(3), Byte)
            m_MR.R.PastDueAct = CType(mSplitData(4), Byte)

            For i As Integer = 0 To m_MR.R.OnOff.Ch.Length - 1
                m_MR.R.OnOff.Ch(i) = CType(Mid(mSplitData(5), i + 1, 1), Byte)
            Next

            Return 0

        Catch ex As Exception
            Return -9
        End Try
    End Function
    ''' <summary>
    ''' remind
    ''' </summary>
    Public ReadOnly Property MainteDate(ByVal Index As Integer) As String
        Get
            ' Index runs from 0 to the channel count minus 1. Entries are Nothing after a failed
            ' MainteDateRead.
            Return m_MainteDate(Index)
        End Get
    End Property

    ''' <summary>
    ''' remind reading
    ''' </summary>
    Public Function MainteDateRead() As Integer
        Try
            ' Entries are cleared first, so a send failure or parse exception leaves Nothing
            ' rather than old dates for any channel not yet parsed.
            For i As Integer = 0 To m_SensorCmd7Count - 1
                m_MainteDate(i) = Nothing
            Next

            m_CommTimeOut = g_Setting.TimeOutA
            Const msEndCmd As String = "PS", mRWCmd As String = "R"
            Dim mPara As String = "", mRead As String = ""

            Dim mReturn As Integer
            mReturn = MakeCmdStrAndSendCmdStr(msEndCmd, mRWCmd, mPara, EOT, mRead, 10, "02")

            If mReturn <> 0 Then
                MainteDateRead = mReturn
                Exit Function
            End If

            For i As Integer = 0 To m_SensorCmd7Count - 1
                ' Each channel takes a seven-character block from offset 10, and its first six
                ' characters are kept. Channel 0 is characters 10 to 15 and channel 2 starts at
                ' 24; the seventh character of each block is skipped.
                m_MainteDate(i) = mRead.Substring(10 + i * 7, 6)
            Next

            MainteDateRead = 0

        Catch ex As Exception
            MainteDateRead = -9
        End Try
    End Function

End Class
