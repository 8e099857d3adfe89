' Reads and writes device settings that are each addressed by a two-letter command (LJ, S7, OI,
' U0, O4, O7, BK, BJ, BL, BW, BU) and sent through MakeCmdStrAndSendCmdStr. Every method sets
' m_CommTimeOut from g_Setting.TimeOutA, sends an R or W request, and returns any non-zero
' transport error unchanged. On success it parses the reply from character 10 onward into a cached
' field, which a property exposes, so callers should read the property only after the method
' returns 0. Several writers resend until the reply echoes the sent data and give up with -5.
' Exceptions, such as a reply too short for Substring or text CInt cannot parse, are logged and
' returned as -9.
Imports DockingE2.BaseCommunication
Imports DockingE2.General

Partial Public Class EAGLE3
    Inherits BaseDevice

#Region "AirValve"
    ''' <summary>
    ''' The first reply digit is stored in m_LELType.Read. The old value is not cleared first, so a
    ''' failed send leaves the previous reading in place.
    ''' </summary>
    Public Function LELTypeWrite(ByVal dat As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sTemp As String = ""
            Dim err As Integer
            Dim str As String


            err = MakeCmdStrAndSendCmdStr("LJ", "W", dat, EOT, sTemp, 10, "02")
            If err <> 0 Then
                Return err
            End If

            ' Offset 10 is where reply data starts in every parser in this class. Only one
            ' character is taken, so the value must be a single digit; anything else makes CInt
            ' throw and the method return -9.
            m_LELType.Read = CInt(sTemp.Substring(10, 1))
            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try

    End Function


    Public ReadOnly Property IRAir As Integer
        Get
            Return m_IRAir
        End Get
    End Property

    Public Function IRAirRead() As Integer
        Try
            ' Cleared before sending, so after any failure IRAir reads 0 rather than a stale
            ' value.
            m_IRAir = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sTemp As String = ""
            Dim err As Integer
            Dim str As String

            err = MakeCmdStrAndSendCmdStr("S7", "R", "", EOT, sTemp, 10, "02")
            If err <> 0 Then
                Return err
            End If

            m_IRAir = CInt(sTemp.Substring(10, 1))
            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try

    End Function

    ''' <summary>
    ''' The cached value is the one the device echoes, not dat itself, and no echo comparison or
    ''' retry is done here.
    ''' </summary>
    Public Function IRAirWrite(ByVal dat As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sTemp As String = ""
            Dim err As Integer
            Dim str As String

            err = MakeCmdStrAndSendCmdStr("S7", "W", dat, EOT, sTemp, 10, "02")
            If err <> 0 Then
                Return err
            End If

            m_IRAir = CInt(sTemp.Substring(10, 1))
            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try

    End Function

#End Region
#Region "Initial Go"

    ''' <summary>
    ''' typ 0 returns the first reply field, which is the position InitialGoWrite fills with bump,
    ''' and typ 1 returns the second, which holds cal. Both read -1 until a read or write succeeds.
    ''' </summary>
    ReadOnly Property InitialGo(ByVal typ As Integer) As Short
        Get
            Return m_OI(typ)
        End Get
    End Property

    Public Function InitialGoRead() As Integer
        Try
            ' -1 marks a value as not read. It stays if the send fails, and it also stays for
            ' m_OI(1) alone when parsing throws after m_OI(0) has been set.
            m_OI(0) = -1
            m_OI(1) = -1
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sTemp As String = ""
            Dim err As Integer
            Dim str As String

            err = MakeCmdStrAndSendCmdStr("OI", "R", "", EOT, sTemp, 10, "02")
            If err <> 0 Then
                Return err
            End If

            m_OI(0) = CShort(sTemp.Substring(10, 1))
            ' Offset 11 is skipped as the separator, so the reply carries two single-digit values
            ' such as "1,0" starting at offset 10.
            m_OI(1) = CShort(sTemp.Substring(12, 1))
            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try

    End Function

    Public Function InitialGoWrite(ByVal bump As Integer, ByVal cal As Integer) As Integer
        Try
            m_OI(0) = -1
            m_OI(1) = -1
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sTemp As String = ""
            Dim err As Integer
            Dim str As String
            Dim count As Integer = 1

            ' Data goes out as "bump,cal", so bump 1 and cal 0 give "1,0". The cached values come
            ' from the reply, not from the arguments.
            err = MakeCmdStrAndSendCmdStr("OI", "W", CStr(bump) & "," & CStr(cal), EOT, sTemp, 10, "02")
            If err <> 0 Then
                Return err
            End If

            m_OI(0) = CShort(sTemp.Substring(10, 1))
            m_OI(1) = CShort(sTemp.Substring(12, 1))
            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try

    End Function
#End Region
    Public ReadOnly Property BLE As Short
        Get
            Return m_BLE
        End Get
    End Property

    Public Function BLERead() As Integer
        Try
            ' Reset to 0 so that a failed read leaves BLE at 0.
            m_BLE = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim iTemp As Integer
            Dim sTemp As String = ""
            Dim err As Integer
            Dim str As String

            err = MakeCmdStrAndSendCmdStr("U0", "R", "", EOT, sTemp, 10, "02")
            If err <> 0 Then
                Return err
            End If

            m_BLE = CShort(sTemp.Substring(10, 1))
            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try

    End Function

    ''' <summary>
    ''' Resends U0 until the reply data from offset 10 matches the sent text exactly. The counter
    ''' starts at 1 and is tested only after a mismatch, so the command goes out at most MaxRetry +
    ''' 1 times. With MaxRetry = 2, mismatches on tries 1, 2 and 3 return -5 after the third. A
    ''' transport error on any try returns at once, with no further retries.
    ''' </summary>
    Public Function BLEWrite(ByVal isOn As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim sTemp As String = ""
            Dim err As Integer
            Dim i As Integer
            Dim sDat As String = CStr(isOn)
            i = 1
            Do
                err = MakeCmdStrAndSendCmdStr("U0", "W", sDat, EOT, sTemp, 10, "02")
                If err <> 0 Then Return err
                ' The comparison covers as many reply characters as sDat has and is case- and
                ' character-exact.
                If sDat = sTemp.Substring(10, sDat.Length) Then Exit Do
                If i > g_Setting.MaxRetry Then Return -5
                i += 1
            Loop

            ' Only the first echoed digit is cached, converted through Integer to Short.
            m_BLE = CShort(CInt(sTemp.Substring(10, 1)))
            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try


    End Function

#Region "BLE ON/Suspend"
    Public ReadOnly Property BLEsuspendON As Integer
        Get
            Return m_BLEsuspendON
        End Get
    End Property

    Public Function ReadBLEsuspendON() As Integer
        Try
            ' Set to -1 before a read but to 0 before WriteBLEsuspendON, so the value left after a
            ' failure depends on which call failed.
            m_BLEsuspendON = -1
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sTemp As String = ""
            Dim err As Integer
            Dim str As String

            err = MakeCmdStrAndSendCmdStr("O4", "R", "", EOT, sTemp, 10, "02")
            If err <> 0 Then
                Return err
            End If

            ' Trim on one character matters only for whitespace. Whitespace becomes an empty
            ' string, CInt rejects it, and the method returns -9.
            m_BLEsuspendON = CInt(sTemp.Substring(10, 1).Trim)
            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try

    End Function

    Public Function WriteBLEsuspendON(ByVal dat As Integer) As Integer
        Try
            m_BLEsuspendON = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sTemp As String = ""
            Dim err As Integer
            Dim str As String

            err = MakeCmdStrAndSendCmdStr("O4", "W", dat, EOT, sTemp, 10, "02")
            If err <> 0 Then
                Return err
            End If

            m_BLEsuspendON = CInt(sTemp.Substring(10, 1).Trim)
            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try

    End Function

    Public ReadOnly Property BLEadvertise As Integer
        Get
            Return m_BLEadvertise
        End Get
    End Property

    ''' <summary>
    ''' Follows the same steps as ReadBLEsuspendON but with command O7, and the cached value is
    ''' reset to 0 instead of -1 before the read.
    ''' </summary>
    Public Function ReadBLEadvertise() As Integer
        Try
            m_BLEadvertise = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sTemp As String = ""
            Dim err As Integer
            Dim str As String

            err = MakeCmdStrAndSendCmdStr("O7", "R", "", EOT, sTemp, 10, "02")
            If err <> 0 Then
                Return err
            End If

            m_BLEadvertise = CInt(sTemp.Substring(10, 1).Trim)
            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try

    End Function

    Public Function WriteBLEadvertise(ByVal dat As Integer) As Integer
        Try
            m_BLEadvertise = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sTemp As String = ""
            Dim err As Integer
            Dim str As String

            err = MakeCmdStrAndSendCmdStr("O7", "W", dat, EOT, sTemp, 10, "02")
            If err <> 0 Then
                Return err
            End If

            m_BLEadvertise = CInt(sTemp.Substring(10, 1).Trim)
            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try

    End Function

#End Region

    ''' <summary>
    ''' If the first data character is ACK, the reply carries no value and Read keeps the 0 set
    ''' below. Otherwise four hex digits are parsed, so "001E" gives 30.
    ''' </summary>
    Public Overrides Function BumpIntervalRead() As Integer
        Try
            m_BumpInterval.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sTemp As String = ""
            Dim err As Integer
            Dim str As String

            err = MakeCmdStrAndSendCmdStr("BK", "R", "", EOT, sTemp, 10, "02")
            If err <> 0 Then
                Return err
            End If

            If sTemp.Substring(10, 1) <> ACK Then
                m_BumpInterval.Read = CInt("&H" & sTemp.Substring(10, 4))
            End If

            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try

    End Function

    ''' <summary>
    ''' The interval is sent as uppercase hex from Hex, left-padded to four digits, so 30 becomes
    ''' "1E" and then "001E". It uses the same echo-and-retry loop as BLEWrite and fails with -5
    ''' after MaxRetry + 1 mismatched replies.
    ''' </summary>
    Public Function BumpIntervalWrite(ByVal calibrationPeriod As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sTemp As String = ""
            Dim err As Integer
            Dim i As Integer
            Dim sDat As String = Hex(calibrationPeriod).PadLeft(4, "0")
            i = 1
            Do
                err = MakeCmdStrAndSendCmdStr("BK", "W", sDat, EOT, sTemp, 10, "02")
                If err <> 0 Then Return err
                If sDat = sTemp.Substring(10, sDat.Length) Then Exit Do
                If i > g_Setting.MaxRetry Then Return -5
                i += 1
            Loop

            ' By this point the reply matched sDat, so for values up to &HFFFF, Read equals
            ' calibrationPeriod.
            m_BumpInterval.Read = CInt("&H" & sTemp.Substring(10, 4))
            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try

    End Function
    Public ReadOnly Property BumpReminder As StructureCommandResponse4
        Get
            Return m_BumpReminder
        End Get
    End Property

    Public Function BumpReminderRead() As Integer
        Try
            m_BumpReminder.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sTemp As String = ""
            Dim err As Integer
            Dim str As String

            err = MakeCmdStrAndSendCmdStr("BJ", "R", "", EOT, sTemp, 10, "02")
            If err <> 0 Then
                Return err
            End If

            ' An ACK-only reply leaves Read at 0, so Read is 0 both for a reply of "0" and for a
            ' reply carrying no value.
            If sTemp.Substring(10, 1) <> ACK Then
                m_BumpReminder.Read = CInt(sTemp.Substring(10, 1))
            End If

            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try

    End Function

    ''' <summary>
    ''' isOn is sent as decimal text using the echo-and-retry loop described at BLEWrite, and only
    ''' the first echoed digit is cached.
    ''' </summary>
    Public Function BumpReminderWrite(ByVal isOn As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sTemp As String = ""
            Dim err As Integer
            Dim i As Integer
            Dim sDat As String = CStr(isOn)
            i = 1
            Do
                err = MakeCmdStrAndSendCmdStr("BJ", "W", sDat, EOT, sTemp, 10, "02")
                If err <> 0 Then Return err
                If sDat = sTemp.Substring(10, sDat.Length) Then Exit Do
                If i > g_Setting.MaxRetry Then Return -5
                i += 1
            Loop

            m_BumpReminder.Read = CInt(sTemp.Substring(10, 1))
            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try

    End Function

    Public ReadOnly Property BumpPeriodCheckMethod As StructureCommandResponse4
        Get
            Return m_BumpPeriodCheckMethod
        End Get
    End Property

    Public Function BumpPeriodCheckMethodRead() As Integer
        Try
            m_BumpPeriodCheckMethod.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sTemp As String = ""
            Dim err As Integer
            Dim str As String

            err = MakeCmdStrAndSendCmdStr("BL", "R", "", EOT, sTemp, 10, "02")
            If err <> 0 Then
                Return err
            End If

            ' Uses the same ACK check as BumpReminderRead, so an ACK-only reply leaves Read at 0.
            If sTemp.Substring(10, 1) <> ACK Then
                m_BumpPeriodCheckMethod.Read = CInt(sTemp.Substring(10, 1).Trim)
            End If

            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try

    End Function

    ''' <summary>
    ''' checkMethod is sent as decimal text and retried until echoed, using the rules described at
    ''' BLEWrite.
    ''' </summary>
    Public Function BumpPeriodCheckMethodWrite(ByVal checkMethod As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sTemp As String = ""
            Dim err As Integer
            Dim i As Integer
            Dim sDat As String = CStr(checkMethod)
            i = 1
            Do
                err = MakeCmdStrAndSendCmdStr("BL", "W", sDat, EOT, sTemp, 10, "02")
                If err <> 0 Then Return err
                If sDat = sTemp.Substring(10, sDat.Length) Then Exit Do
                If i > g_Setting.MaxRetry Then Return -5
                i += 1
            Loop

            m_BumpPeriodCheckMethod.Read = CInt(sTemp.Substring(10, 1).Trim)
            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try

    End Function

    ''' <summary>
    ''' Exposes the per-channel values filled by BWRead and BWWrite. The setter replaces the whole
    ''' cached structure.
    ''' </summary>
    Public Property cmdBW As ResponseByteChCmd
        Get
            Return m_BW
        End Get
        Set(ByVal value As ResponseByteChCmd)
            m_BW = value
        End Set
    End Property

    Public Function BWRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim i As Integer
            Dim sCmd As String
            Dim sDat As String
            Dim sTemp As String
            Dim sCh() As String
            Dim err As Integer

            sCmd = "BW"
            sDat = ""
            sTemp = ""
            err = MakeCmdStrAndSendCmdStr(sCmd, "R", sDat, EOT, sTemp, 10, "02")
            If err <> 0 Then Return err

            ' The reply holds one digit per channel back to back, with no separators, and channel
            ' i sits at offset 10 + i. With SensorCmd7Count = 3, data "101" gives Ch = 1, 0, 1.
            For i = 0 To SensorCmd7Count - 1
                m_BW.R.Ch(i) = CInt(sTemp.Substring(10 + i, 1))
            Next


            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try

    End Function

    ''' <summary>
    ''' sensorPlusOne must have at least SensorCmd7Count entries. Otherwise the indexing throws and
    ''' -9 is returned before anything is sent.
    ''' </summary>
    Public Function BWWrite(ByVal sensorPlusOne() As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim i As Integer
            Dim j As Integer
            Dim sCmd As String
            Dim sDat As String
            Dim sTemp As String
            Dim errDetail As String
            Dim sComma As String
            Dim err As Integer

            sCmd = "BW"
            sDat = ""
            sTemp = ""
            errDetail = ""
            sComma = ""
            ' Builds comma-separated decimal text, so {1, 0, 1} becomes "1,0,1", unlike the
            ' comma-free reply parsed below.
            For j = 0 To SensorCmd7Count - 1
                sDat = sDat & sComma & CStr(sensorPlusOne(j))
                sComma = ","
            Next

            err = MakeCmdStrAndSendCmdStr(sCmd, "W", sDat, EOT, sTemp, 10, "02")
            If err <> 0 Then Return err

            For i = 0 To SensorCmd7Count - 1
                m_BW.R.Ch(i) = CInt(sTemp.Substring(10 + i, 1))
            Next


            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try

    End Function

    Public Function BumpCondRead() As Integer
        Try
            ' A new structure replaces the cached conditions, so a failed send leaves default
            ' fields rather than old ones. A throw partway through parsing still keeps the fields
            ' assigned before it.
            m_BumpCond = New StructureCommandResponse40
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sTemp As String = ""
            Dim err As Integer
            Dim str As String

            err = MakeCmdStrAndSendCmdStr("BU", "R", "", EOT, sTemp, 10, "02")
            If err <> 0 Then
                Return err
            End If

            ' Reply layout is two hex digits at offsets 10, 13 and 16 with separators at 12, 15
            ' and 18, then a decimal digit at 19. For example, "1E,32,0A,1" gives BumpTime 30,
            ' threshold 50, BumpFailCalTime 10 and BumpFailCal 1.
            m_BumpCond.BumpTime = CInt("&H" & sTemp.Substring(10, 2).Trim)
            m_BumpCond.threshold = CInt("&H" & sTemp.Substring(13, 2).Trim)
            m_BumpCond.BumpFailCalTime = CInt("&H" & sTemp.Substring(16, 2).Trim)
            m_BumpCond.BumpFailCal = CInt(sTemp.Substring(19, 1).Trim)

            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try

    End Function

    Public Function BumpCondWrite(ByVal BumpTime As Integer, ByVal threshold As Integer, ByVal BumpFailCalTime As Integer, ByVal BumpFailCal As Integer) As Integer
        Try

            m_BumpCond = New StructureCommandResponse40
            m_CommTimeOut = g_Setting.TimeOutA
            Dim sTemp As String = ""
            Dim err As Integer
            Dim str As String

            ' Produces the layout BumpCondRead parses, with each of the first three values padded
            ' to two hex digits, so 10 becomes "0A". No echo check or retry is done, and the
            ' cached values come from the reply.
            err = MakeCmdStrAndSendCmdStr("BU", "W", Hex(BumpTime).PadLeft(2, "0") & "," & Hex(threshold).PadLeft(2, "0") & "," & Hex(BumpFailCalTime).PadLeft(2, "0") & "," & BumpFailCal, EOT, sTemp, 10, "02")
            If err <> 0 Then
                Return err
            End If
            m_BumpCond.BumpTime = CInt("&H" & sTemp.Substring(10, 2).Trim)
            m_BumpCond.threshold = CInt("&H" & sTemp.Substring(13, 2).Trim)
            m_BumpCond.BumpFailCalTime = CInt("&H" & sTemp.Substring(16, 2).Trim)
            m_BumpCond.BumpFailCal = CInt(sTemp.Substring(19, 1).Trim)

            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try

    End Function

    Public Property cmdBO As ResponseSBO_E3
        Get
            Return m_BO
        End Get
        Set(ByVal value As ResponseSBO_E3)
            m_BO = value
        End Set
    End Property
End Class
