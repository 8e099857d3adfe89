'*********************************************************************************************
'GX6100.vb
'
'History  : Ver. 1.0.1.52
'           Defect 40465 Bump Test毎のWarning/Alarm回数表示対応
'           module relocaton from partial class definition file. A17SZ004659
'*********************************************************************************************

#Region "Option, Using/Imports directives"

Option Explicit On


#End Region


Partial Public Class GX6100
    Inherits BaseDevice

#Region "Defined command/response structures and variables"

    '---------------------------------------------------------------------
    '	9.2 Span Configuration
    '---------------------------------------------------------------------
    '	SW	SC
    '

    '   SO  Bump History
    '
    '           Command Structure
    ''11.3 Calibration and Bump History

    '   BK	Interval of Bump test(0..999)minites

    '   BL	Bump periodical check method

    'BW	Bump test span

    'BO         Last bump history

    'MR         Notice span value

#End Region

#Region "Private method"


#End Region

#Region "SW span 9.2 Span Configuration"

    '      SW     SC
    '

    Public Function SWRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            '--- SW read
            Dim strCMD As String = "SW"
            Dim strMode As String = "R"
            Dim strData As String = ""
            Dim strRec As String = ""
            ' A non-zero result from MakeCmdStrAndSendCmdStr is passed straight back to the
            ' caller. Only a 0 result leads on to parsing, so m_SW keeps its old values when the
            ' send fails.
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(strCMD, strMode, strData, EndCodeEOT, strRec, 10, "02")
            If Not ret = 0 Then Return ret
            ' The reply holds one digit per channel, packed with no separators from offset 10.
            ' Channel i is read from offset 10+i. A non-digit character makes CType throw, and the
            ' method returns -9.
            For i = 0 To SensorCmd7Count - 1
                m_SW.R.Ch(i) = CType(strRec.Substring(10 + i, 1), Integer)
            Next
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Function SWWrite(ByVal sensorPlusOne() As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            '--- SW write
            Dim strCMD As String = "SW"
            Dim strMode As String = "W"
            Dim strData As String = ""
            Dim strRec As String = ""
            Dim strDot As String = ""
            For i = 0 To SensorCmd7Count - 1
                ' This builds a comma-separated list with no trailing comma. For SensorCmd7Count =
                ' 3 and values 1, 0, 2 the data is "1,0,2".
                strData += strDot & sensorPlusOne(i)
                strDot = ","
            Next
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(strCMD, strMode, strData, EndCodeEOT, strRec, 10, "02")
            If Not ret = 0 Then Return ret
            For i = 0 To SensorCmd7Count - 1
                ' The echoed data is taken from offset 10 with the same length as the sent list,
                ' then split on commas. Element i goes to channel i. A reply shorter than offset
                ' 10 plus that length throws, and the method returns -9.
                m_SW.R.Ch(i) = CType(Split(strRec.Substring(10, strData.Length), ",")(i), Integer)
            Next
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#Region "Last Bump Calibration data SO and SO"
    ''' <summary>
    ''' This exposes the same m_SO structure that LastCalibrationRead fills. LastBumpRead also
    ''' copies from it when its own send fails.
    ''' </summary>
    Public Property cmdSO() As BaseCommunication.ResponseSBO
        Get
            Return m_SO
        End Get
        Set(ByVal value As BaseCommunication.ResponseSBO)
            m_SO = value
        End Set
    End Property

    '   SO   Bump History
    '
    '           Command Structure
    Public Overrides Function LastCalibrationRead() As Integer
        Try
            Dim RetInt As Integer
            Dim strCMD As String
            Dim strMode As String
            Dim strData As String
            Dim stdcmdread As String
            Dim chid As Integer


            m_CommTimeOut = g_Setting.TimeOutA
            strCMD = "SO"
            strMode = "R"
            strData = ""
            stdcmdread = ""
            ' In this file -9 means an exception was caught and -5 means retries ran out. Any
            ' other non-zero value comes from MakeCmdStrAndSendCmdStr.
            RetInt = MakeCmdStrAndSendCmdStr(strCMD, strMode, strData, EndCodeEOT, stdcmdread, 10, "02")
            If RetInt <> 0 Then Return RetInt

            ' The last four characters of the reply are dropped before the comma split, so the
            ' final channel field does not carry them.
            stdcmdread = Mid(stdcmdread, 1, Len(stdcmdread) - 4)
            Dim RedData As Array
            RedData = Split(stdcmdread, ",")

            ' SO  Bump History
            '           Command Structure
            ''11.3 Calibration and Bump History
            Dim DataLen As Integer

            DataLen = 3
            ' The seven channels take three fields each, starting at field index 2. Channel 0 uses
            ' fields 2, 3 and 4, channel 1 uses 5, 6 and 7, and channel 6 uses 20, 21 and 22. A
            ' reply with fewer fields throws, and the method returns -9.
            For chid = 0 To 6
                With m_SO.R.Ch(chid)
                    .Dates = yyMMddHHmmss2DateTime(RedData(chid * DataLen + 2))
                    ' Each value field is split into a one-character range prefix and the rest.
                    ' For example "1123" gives RangeStr "1" and Data "123".
                    .Before.RangeStr = Mid(RedData(chid * DataLen + 3), 1, 1)
                    .Before.Data = Mid(RedData(chid * DataLen + 3), 2)
                    .After.RangeStr = Mid(RedData(chid * DataLen + 4), 1, 1)
                    .After.Data = Mid(RedData(chid * DataLen + 4), 2)

                End With
            Next

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

#End Region

#Region "BW Bump Interval BO Last Bump History"

    Public Overrides Function BumpIntervalRead() As Integer
        Try
            Dim strCMD As String
            Dim strMode As String
            Dim strData As String
            Dim stdcmdread As String
            Dim RetInt As Integer

            ' Read is cleared before the exchange. After a failed send or an exception it stays 0
            ' rather than keeping a stale interval.
            m_BumpInterval.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            strCMD = "BK"
            strMode = "R"
            strData = ""
            stdcmdread = ""
            RetInt = MakeCmdStrAndSendCmdStr(strCMD, strMode, strData, EndCodeEOT, stdcmdread, 10, "02")
            If RetInt <> 0 Then Return RetInt

            ' If the first payload character equals CH_ACK, no value is parsed and Read stays 0.
            If Not stdcmdread.Substring(10, 1) = CH_ACK Then
                ' The payload is four hex digits, and prefixing "&H" lets CType parse them as hex.
                ' For example "0078" gives 120.
                m_BumpInterval.Read = CType("&H" + stdcmdread.Substring(10, 4), Integer)
            End If

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Function BumpIntervalWrite(ByVal calibrationPeriod As Integer) As Integer
        Try
            Dim RetInt As Integer
            Dim strCMD As String
            Dim strMode As String
            Dim strData As String
            Dim stdcmdread As String

            m_CommTimeOut = g_Setting.TimeOutA
            strCMD = "BK"
            strMode = "W"
            ' The value is sent as four upper-case hex digits, so 120 becomes "0078". Values above
            ' hex FFFF give more than four digits.
            strData = Hex(calibrationPeriod).PadLeft(4, "0"c)
            stdcmdread = ""

            Dim Times As Integer
            Times = 1
            ' The command is resent until the device echoes the sent data at offset 10. Times
            ' starts at 1 and the check runs after each mismatch, so MaxRetry = 3 allows four
            ' sends before -5 is returned.
            Do While (1)
                RetInt = MakeCmdStrAndSendCmdStr(strCMD, strMode, strData, EndCodeEOT, stdcmdread, 10, "02")
                If Not RetInt = 0 Then Return RetInt

                If strData = stdcmdread.Substring(10, strData.Length) Then Exit Do

                If Times > g_Setting.MaxRetry Then
                    Return -5
                End If
                Times += 1
            Loop

            ' The stored value is decoded from the confirmed echo, so Read reflects what the
            ' device accepted.
            m_BumpInterval.Read = CType("&H" + stdcmdread.Substring(10, 4), Integer)

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    '   BJ    Bump Reminder
    '
    '           Command Structure Value meaning is same of Zero gain Reminder
    Public ReadOnly Property BumpReminder() As BaseCommunication.StructureCommandResponse4
        Get
            Return m_BumpReminder
        End Get
    End Property



    Public Function BumpReminderRead() As Integer
        Try
            Dim RetInt As Integer
            Dim strCMD As String
            Dim strMode As String
            Dim strData As String
            Dim stdcmdread As String

            ' Read is reset to 0 first, so a failed read leaves 0 rather than an older value.
            m_BumpReminder.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            strCMD = "BJ"
            strMode = "R"
            strData = ""
            stdcmdread = ""
            RetInt = MakeCmdStrAndSendCmdStr(strCMD, strMode, strData, EndCodeEOT, stdcmdread, 10, "02")
            If RetInt <> 0 Then Return RetInt

            ' A CH_ACK at offset 10 leaves Read at 0. Otherwise the single character there must be
            ' a digit, or CType throws and the method returns -9.
            If Not stdcmdread.Substring(10, 1) = CH_ACK Then
                m_BumpReminder.Read = CType(stdcmdread.Substring(10, 1), Integer)
            End If

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Function BumpReminderWrite(ByVal isOn As Integer) As Integer
        Try
            Dim Times As Integer
            Dim RetInt As Integer
            Dim strCMD As String
            Dim strMode As String
            Dim strData As String
            Dim stdcmdread As String

            m_CommTimeOut = g_Setting.TimeOutA
            strCMD = "BJ"
            strMode = "W"
            ' The integer is converted implicitly to its decimal text. Only the first character of
            ' the echo is parsed back, so a value of 10 or more would be stored as its first
            ' digit.
            strData = isOn
            stdcmdread = ""

            Times = 1
            Do While (1)
                RetInt = MakeCmdStrAndSendCmdStr(strCMD, strMode, strData, EndCodeEOT, stdcmdread, 10, "02")
                If Not RetInt = 0 Then Return RetInt

                ' This is the same echo-and-retry rule as BumpIntervalWrite: a send error returns
                ' at once, and a mismatch retries until Times exceeds MaxRetry.
                If strData = stdcmdread.Substring(10, strData.Length) Then Exit Do

                If Times > g_Setting.MaxRetry Then
                    Return -5
                End If

                Times += 1
            Loop

            m_BumpReminder.Read = CType(stdcmdread.Substring(10, 1), Integer)

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    '   BL  Bump periodical check method
    '

    Public ReadOnly Property BumpPeriodCheckMethod() As BaseCommunication.StructureCommandResponse4
        Get
            Return m_BumpPeriodCheckMethod
        End Get
    End Property


    Public Function BumpPeriodCheckMethodRead() As Integer
        Try
            Dim RetInt As Integer
            Dim strCMD As String
            Dim strMode As String
            Dim strData As String
            Dim stdcmdread As String

            ' This is cleared first, like the other reads, so failure leaves 0.
            m_BumpPeriodCheckMethod.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            strCMD = "BL"
            strMode = "R"
            strData = ""
            stdcmdread = ""
            RetInt = MakeCmdStrAndSendCmdStr(strCMD, strMode, strData, EndCodeEOT, stdcmdread, 10, "02")
            If RetInt <> 0 Then Return RetInt

            If Not stdcmdread.Substring(10, 1) = CH_ACK Then
                ' Trim turns a blank character into an empty string. CType then throws, and the
                ' method returns -9 instead of storing a value.
                m_BumpPeriodCheckMethod.Read = CType(stdcmdread.Substring(10, 1).Trim(), Integer)
            End If

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Function BumpPeriodCheckMethodWrite(ByVal checkMethod As Integer) As Integer
        Try
            Dim Timetimes As Integer
            Dim RetInt As Integer
            Dim strCMD As String
            Dim strMode As String
            Dim strData As String
            Dim stdcmdread As String

            m_CommTimeOut = g_Setting.TimeOutA
            strCMD = "BL"
            strMode = "W"
            ' The value is sent as its decimal text. The echo check compares the full text, but
            ' only one character is decoded afterwards.
            strData = checkMethod
            stdcmdread = ""

            Timetimes = 1
            Do While (1)
                RetInt = MakeCmdStrAndSendCmdStr(strCMD, strMode, strData, EndCodeEOT, stdcmdread, 10, "02")
                If Not RetInt = 0 Then Return RetInt

                ' A non-zero send result ends the loop immediately. A wrong echo is retried up to
                ' MaxRetry + 1 sends in total before -5 is returned.
                If strData = stdcmdread.Substring(10, strData.Length) Then Exit Do

                If Timetimes > g_Setting.MaxRetry Then
                    Return -5
                End If
                Timetimes += 1
            Loop

            m_BumpPeriodCheckMethod.Read = CType(stdcmdread.Substring(10, 1).Trim(), Integer)
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

#End Region


#Region "BW span 9.3 Bump Span"

    '  BW     BS

    Public Property cmdBW() As BaseCommunication.ResponseByteChCmd
        Get
            Return m_BW
        End Get
        Set(ByVal value As BaseCommunication.ResponseByteChCmd)
            m_BW = value
        End Set
    End Property

    Public Function BWRead() As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA
            '--- BW read
            Dim strCMD As String = "BW"
            Dim strMode As String = "R"
            Dim strData As String = ""
            Dim strRec As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(strCMD, strMode, strData, EndCodeEOT, strRec, 10, "02")
            If Not ret = 0 Then Return ret
            ' Like SWRead, the reply packs one digit per channel from offset 10.
            For i = 0 To SensorCmd7Count - 1
                m_BW.R.Ch(i) = CType(strRec.Substring(10 + i, 1), Integer)
            Next
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Function BWWrite(ByVal sensorPlusOne() As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            '--- BW write
            Dim strCMD As String = "BW"
            Dim strMode As String = "W"
            Dim strData As String = ""
            Dim strRec As String = ""
            Dim strDot As String = ""
            For i = 0 To SensorCmd7Count - 1
                ' The write payload is comma-separated, as in SWWrite. For example "1,0,2" is sent
                ' for three channels.
                strData += strDot & sensorPlusOne(i)
                strDot = ","
            Next
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(strCMD, strMode, strData, EndCodeEOT, strRec, 10, "02")
            If Not ret = 0 Then Return ret
            For i = 0 To SensorCmd7Count - 1
                ' The echo is decoded one character per channel at offset 10+i. This differs from
                ' SWWrite, which splits the echoed text on commas.
                m_BW.R.Ch(i) = CType(strRec.Substring(10 + i, 1), Integer)
            Next
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function
#End Region

#Region " Last Bump SO and BO structures"

    ''' <summary>
    ''' m_BO shares the ResponseSBO layout with m_SO, which lets LastBumpRead copy channel entries
    ''' field by field.
    ''' </summary>
    Public Property cmdBO() As BaseCommunication.ResponseSBO
        Get
            Return m_BO
        End Get
        Set(ByVal value As BaseCommunication.ResponseSBO)
            m_BO = value
        End Set
    End Property

    '   BO   Last Bump History
    '
    '           Command Structure

    Public Overrides Function LastBumpRead() As Integer
        Try
            Dim RetInt As Integer
            Dim strCMD As String
            Dim strMode As String
            Dim strData As String
            Dim stdcmdread As String
            Dim chid As Integer
            Dim DataLen As Integer


            m_CommTimeOut = g_Setting.TimeOutA
            strCMD = "BO"
            strMode = "R"
            strData = ""
            stdcmdread = ""
            ' Unlike the other reads, the send result is not checked here. The reply is trimmed
            ' and split before RetInt is looked at, and a reply shorter than four characters makes
            ' Mid throw, giving -9.
            RetInt = MakeCmdStrAndSendCmdStr(strCMD, strMode, strData, EndCodeEOT, stdcmdread, 10, "02")

            stdcmdread = Mid(stdcmdread, 1, Len(stdcmdread) - 4)

            Dim RedData As Array
            RedData = Split(stdcmdread, ",")

            ' BO  Last Bump interval History
            '        Command Structure

            If RetInt <> 0 Then
                ' When the send failed, each of the seven bump entries is filled from the
                ' calibration history last loaded into m_SO by LastCalibrationRead. The method
                ' still returns 0 in that case.
                For chid = 0 To 6
                    With m_BO.R.Ch(chid)
                        .Dates = m_SO.R.Ch(chid).Dates
                        .Before.RangeStr = m_SO.R.Ch(chid).Before.RangeStr
                        .Before.Data = m_SO.R.Ch(chid).Before.Data
                        .After.RangeStr = m_SO.R.Ch(chid).After.RangeStr
                        .After.Data = m_SO.R.Ch(chid).After.Data
                    End With
                Next
            Else
                ' BO  Last Bump interval History
                '        Command Structure

                DataLen = 3
                ' The field layout matches LastCalibrationRead: three fields per channel from
                ' index 2, each value field split into a one-character range and the data.
                For chid = 0 To 6
                    With m_BO.R.Ch(chid)
                        .Dates = yyMMddHHmmss2DateTime(RedData(chid * DataLen + 2))
                        .Before.RangeStr = Mid(RedData(chid * DataLen + 3), 1, 1)
                        .Before.Data = Mid(RedData(chid * DataLen + 3), 2)
                        .After.RangeStr = Mid(RedData(chid * DataLen + 4), 1, 1)
                        .After.Data = Mid(RedData(chid * DataLen + 4), 2)
                    End With
                Next
            End If

            ' Both branches reach this line, so a caller cannot tell from the return value whether
            ' m_BO came from the device or from m_SO.
            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function
#End Region


#Region "MR Zero gain Reminder"

    '		MR   Zero gain Reminder
    '
    '           Command Structure
    Public Property cmdMR() As ResponseMR
        Get
            Return m_MR
        End Get
        Set(ByVal value As ResponseMR)
            m_MR = value
        End Set
    End Property


    Public Function NoticeRead() As Integer                         '5 2 Caliburate Datetime Setting
        Try
            ' m_MR is reset before the exchange, so a failed read leaves it cleared rather than
            ' holding old device settings.
            m_MR = Nothing
            ' ReDim with upper bound 6 gives seven OnOff entries, indices 0 to 6. The decoding
            ' loops below take their channel count from this length.
            ReDim m_MR.R.OnOff.Ch(6)
            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCMD As String
            Dim strMode As String
            Dim strData As String
            Dim stdcmdread As String
            Dim RetInt As Integer
            '-----------------------
            strCMD = "MR"
            strMode = "R"
            strData = ""
            stdcmdread = ""
            RetInt = MakeCmdStrAndSendCmdStr(strCMD, strMode, strData, EndCodeEOT, stdcmdread, 10, "02")
            If RetInt <> 0 Then Return RetInt

            stdcmdread = Mid(stdcmdread, 1, Len(stdcmdread) - 4)
            Dim RedData As Array
            RedData = Split(stdcmdread, ",")

            ' Field 2 is hex text for the day count, for example "001E" gives 30. Fields 3 and 4
            ' are decimal and must fit in a Byte, or CType throws and the method returns -9.
            m_MR.R.Days = CType("&H" & RedData(2), UInteger)
            m_MR.R.Disp = CType(RedData(3), Byte)
            m_MR.R.PastDueAct = CType(RedData(4), Byte)
            For i = 0 To m_MR.R.OnOff.Ch.Length - 1
                ' Field 5 is a string of one digit per channel, and channel i takes character i+1.
                ' For "1011001", channel 0 is 1 and channel 1 is 0. Mid returns an empty string
                ' past the end, and CType then throws.
                m_MR.R.OnOff.Ch(i) = CType(Mid(RedData(5), i + 1, 1), Byte)

            Next


            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Function NoticeWrite(ByVal Dat As ResponseMR) As Integer    'Calibduration Status Setting
        Try
            Dim Timetimes As Integer
            Dim RetInt As Integer
            Dim strCMD As String
            Dim strMode As String
            Dim strData As String
            Dim stdcmdread As String
            '-------
            '  MR used at All units
            m_CommTimeOut = g_Setting.TimeOutA
            strCMD = "MR"
            strMode = "W"

            strData = ""

            ' Days is written as four hex digits and Disp and PastDueAct as decimal, each followed
            ' by a comma. The per-channel flags are then appended with no separators, giving a
            ' payload like "001E,1,0,1011001".
            strData += Dat.R.Days.ToString("X4") & ","
            strData += Dat.R.Disp & ","
            strData += Dat.R.PastDueAct & ","

            For i = 0 To Dat.R.OnOff.Ch.Length - 1
                ' The flag count comes from the caller's Dat.R.OnOff array. This can differ from
                ' the m_MR array length used when the echo is decoded below.
                strData &= Dat.R.OnOff.Ch(i)
            Next

            stdcmdread = ""

            Timetimes = 1
            Do While (1)
                RetInt = MakeCmdStrAndSendCmdStr(strCMD, strMode, strData, EndCodeEOT, stdcmdread, 10, "02")
                If Not RetInt = 0 Then Return RetInt

                ' The full payload must come back unchanged at offset 10 before it is accepted.
                ' Each mismatch resends, up to MaxRetry + 1 sends, and then -5 is returned.
                If strData = stdcmdread.Substring(10, strData.Length) Then Exit Do

                If Timetimes > g_Setting.MaxRetry Then
                    Return -5
                End If
                Timetimes += 1
            Loop

            '----
            stdcmdread = Mid(stdcmdread, 1, Len(stdcmdread) - 4)
            Dim RedData As Array
            RedData = Split(stdcmdread, ",")

            ' The confirmed reply is parsed the same way as in NoticeRead. The number of flags
            ' decoded follows m_MR's existing OnOff array, which NoticeRead sizes to seven.
            m_MR.R.Days = CType("&H" & RedData(2), UInteger)
            m_MR.R.Disp = CType(RedData(3), Byte)
            m_MR.R.PastDueAct = CType(RedData(4), Byte)

            For i = 0 To m_MR.R.OnOff.Ch.Length - 1
                m_MR.R.OnOff.Ch(i) = CType(Mid(RedData(5), i + 1, 1), Byte)

            Next

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

#End Region

#Region "Mainte Date"
    ''' <summary>
    ''' Index is passed straight to the m_MainteDate array, so a value outside its bounds throws to
    ''' the caller.
    ''' </summary>
    Public ReadOnly Property MainteDate(ByVal Index As Integer) As String

        Get
            Return m_MainteDate(Index)
        End Get
    End Property

    Public Function MainteDateRead() As Integer 'R020A009NE ADD
        Try
            ' Every entry is cleared first, so after a failed or partial read an entry stays
            ' Nothing rather than showing an earlier date.
            For i = 0 To m_SensorCmd7Count - 1
                m_MainteDate(i) = Nothing
            Next

            m_CommTimeOut = g_Setting.TimeOutA
            Dim strCMD As String = "PS"
            Dim strMode As String = "R"
            Dim strData As String = ""
            Dim strRec As String = ""
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(strCMD, strMode, strData, EndCodeEOT, strRec, 10, "02")
            If Not ret = 0 Then Return ret

            For i = 0 To m_SensorCmd7Count - 1
                ' Channel data sits in seven-character slots from offset 10, and the first six
                ' characters of each slot are kept. Channel 2 is read from offsets 24 to 29. A
                ' short reply throws partway through the loop, leaving later entries as Nothing
                ' and returning -9.
                m_MainteDate(i) = strRec.Substring(10 + i * 7, 6)
            Next
            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function
#End Region

End Class
