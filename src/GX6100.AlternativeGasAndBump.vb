' Device command wrappers for the GX6100: each command method sets the communication timeout to
' g_Setting.TimeOutA, sends one two-letter command with a mode letter ("R", "W", "C" or "D")
' through MakeCmdStrAndSendCmdStr, and parses the reply into member fields that the indexed or
' read-only properties expose. Reply data is taken either at fixed character offsets starting at
' 10, or from comma-split fields after the last four characters are dropped. Three of the writes
' resend until the reply echoes the sent data and return -5 once the retries run out. Results are
' 0 on success, the send call's nonzero code passed through unchanged, or -9 for any exception,
' including a reply too short for the offsets it is cut at. The properties hold device data only
' after the matching read or write has succeeded.
Imports DockingE2.General

Partial Public Class GX6100
    Inherits BaseDevice

    ''' <summary>
    '''  コンセント制御のON/OFF
    ''' </summary>
    Public Overrides Function LaunchBreakOnOffWrite(ByVal isOn As Integer) As Integer

        Dim ret As Integer
        ' Writes the on/off value and keeps resending until the device echoes it back, then stores
        ' the echoed state in m_LaunchBreakOnOff.Read.
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmd As String = "XL"
            ' The Integer is converted implicitly, so isOn = 1 gives "1", and the echo check
            ' compares that many characters at offset 10.
            Dim tgt As String = isOn
            Dim resp As String = ""
            Dim r As Integer
            Dim cnt As Integer = 1

            ' cnt starts at 1 and is checked after each mismatch, so the command is sent up to
            ' MaxRetry + 1 times. With MaxRetry = 3, the fourth mismatching echo makes cnt 4 > 3,
            ' and the method returns -5.
            Do While True
                r = MakeCmdStrAndSendCmdStr(cmd, "W", tgt, EndCodeEOT, resp, 10, "02")
                If Not r = 0 Then Return r
                If tgt = resp.Substring(10, tgt.Length) Then
                    Exit Do
                End If
                If cnt > g_Setting.MaxRetry Then Return -5
                cnt += 1
            Loop
            ' Only the first echoed character is stored, so a multi-digit isOn is saved as its
            ' leading digit.
            m_LaunchBreakOnOff.Read = CInt(resp.Substring(10, 1))
            ret = 0
        Catch ex As Exception
            ret = -9
        End Try
        Return ret
    End Function


    Public Property cmdI2C(ByVal idx As Integer) As Byte
        Get
            ' Indexed access to the seven check flags that AlternativeGasCheck fills; an index
            ' outside the array throws.
            Return m_I2C(idx)
        End Get
        Set(ByVal Value As Byte)
            m_I2C(idx) = Value
        End Set
    End Property
    Public Property cmdI2(ByVal idx As Integer) As Byte
        Get
            ' Indexed access to the seven flags filled by AlternativeGasRead and
            ' AlternativeGasWrite.
            Return m_I2(idx)
        End Get
        Set(ByVal Value As Byte)
            m_I2(idx) = Value
        End Set
    End Property
    Public Property cmdI2D(ByVal idx As Integer) As Single
        Get
            ' Indexed access to the seven factors filled by AlternativeGasFactorRead.
            Return m_I2D(idx)
        End Get
        Set(ByVal Value As Single)
            m_I2D(idx) = Value
        End Set
    End Property

    Public Function AlternativeGasRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmd As String = "I2"
            Dim dat As String = ""
            Dim resp As String = ""
            Dim r As Integer
            r = MakeCmdStrAndSendCmdStr(cmd, "R", dat, EndCodeEOT, resp, 10, "02")
            If r <> 0 Then Return r

            ' Drops the last four characters of the reply before splitting, so the trailer is not
            ' part of the final comma field.
            resp = Mid(resp, 1, Len(resp) - 4)
            Dim arr As Array = Split(resp, ",")
            Dim i As Integer
            For i = 0 To 6
                ' Field 2 carries one digit per entry. Each single character is converted
                ' implicitly to Byte, so a field shorter than seven characters yields "" and
                ' throws, which makes the method return -9.
                m_I2(i) = Mid(arr(2), i + 1, 1)
            Next
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Function AlternativeGasWrite(ByVal dat As String) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmd As String = "I2"
            Dim resp As String = ""
            Dim r As Integer
            ' Sends dat as given and refreshes m_I2 from the reply, so after a successful write
            ' m_I2 holds what the device reports, not dat.
            r = MakeCmdStrAndSendCmdStr(cmd, "W", dat, EndCodeEOT, resp, 10, "02")
            If r <> 0 Then Return r

            resp = Mid(resp, 1, Len(resp) - 4)
            Dim arr As Array = Split(resp, ",")
            Dim i As Integer
            For i = 0 To 6
                m_I2(i) = Mid(arr(2), i + 1, 1)
            Next
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Function AlternativeGasCheck() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmd As String = "I2"
            Dim dat As String = ""
            Dim resp As String = ""
            Dim r As Integer
            ' Same reply layout as the read, but the "C" mode fills the separate m_I2C array,
            ' leaving m_I2 untouched.
            r = MakeCmdStrAndSendCmdStr(cmd, "C", dat, EndCodeEOT, resp, 10, "02")
            If r <> 0 Then Return r

            resp = Mid(resp, 1, Len(resp) - 4)
            Dim arr As Array = Split(resp, ",")
            Dim i As Integer
            For i = 0 To 6
                m_I2C(i) = Mid(arr(2), i + 1, 1)
            Next
            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Function AlternativeGasFactorRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmd As String = "I2"
            Dim dat As String = ""
            Dim resp As String = ""
            Dim r As Integer

            r = MakeCmdStrAndSendCmdStr(cmd, "D", dat, EndCodeEOT, resp, 10, "02")
            If r <> 0 Then Return r

            resp = Mid(resp, 1, Len(resp) - 4)
            Dim arr As Array = Split(resp, ",")
            Dim i As Integer
            For i = 0 To 6
                ' Unlike the flag commands, each of the seven entries has its own comma field,
                ' arr(2) through arr(8), converted by Hex2Single.
                m_I2D(i) = Hex2Single(arr(i + 2))
            Next

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public ReadOnly Property CalGroup(ByVal Index As Integer) As Integer
        Get
            Return m_CalGroup(Index)
        End Get

    End Property

    Public Function CalGroupRead() As Integer

        Dim cmd As String
        Dim dat As String
        Dim i As Integer
        Dim ret As Integer
        Dim resp As String


        Try
            ' Zeroing first means a failed or throwing read leaves 0 in every group slot rather
            ' than stale values.
            For i = 0 To SensorCmd7Count - 1
                m_CalGroup(i) = 0
            Next
            m_CommTimeOut = g_Setting.TimeOutA

            cmd = "LQ"
            dat = ""
            resp = ""
            ret = MakeCmdStrAndSendCmdStr(cmd, "R", dat, EndCodeEOT, resp, 10, "02")
            If ret <> 0 Then Return ret

            For i = 0 To SensorCmd7Count - 1
                ' The read reply packs one digit per sensor with no separators, starting at offset
                ' 10.
                m_CalGroup(i) = resp.Substring(10 + i, 1)
            Next
            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function

    ''' <summary>
    ''' Sends the first SensorCmd7Count groups of dat as a comma list and retries until the echo
    ''' matches. dat must have at least that many elements, otherwise indexing throws and -9 is
    ''' returned.
    ''' </summary>
    Public Function CalGroupWrite(ByVal dat() As Integer) As Integer

        Dim cmd As String
        Dim buf As String
        Dim cnt As Integer
        Dim n As Integer
        Dim ret As Integer
        Dim resp As String
        Dim sep As String


        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmd = "LQ"
            buf = ""
            resp = ""
            cnt = 1

            sep = ""
            ' With SensorCmd7Count = 3 and dat = {1, 2, 0}, buf becomes "1,2,0".
            For n = 0 To SensorCmd7Count - 1
                buf = buf & sep & dat(n)
                sep = ","
            Next

            Do While True
                ret = MakeCmdStrAndSendCmdStr(cmd, "W", buf, EndCodeEOT, resp, 10, "02")
                If ret <> 0 Then Return ret
                ' The write reply echoes buf at offset 10; the loop exits only on an exact match,
                ' with the same retry count as LaunchBreakOnOffWrite.
                If buf = resp.Substring(10, buf.Length) Then
                    Exit Do
                End If
                If cnt > g_Setting.MaxRetry Then Return -5
                cnt += 1
            Loop

            For n = 0 To SensorCmd7Count - 1
                ' The echo contains commas, so digits sit at 10, 12, 14, and so on. This layout
                ' holds only when every group value is a single digit.
                m_CalGroup(n) = resp.Substring(10 + n * 2, 1)
            Next

            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function

    Public Property cmdLY() As GX6100.ResponseLY
        Get
            Return m_LY
        End Get
        Set(ByVal Value As GX6100.ResponseLY)
            m_LY = Value
        End Set
    End Property

    Public Function LimitCylinderGRead(ByVal gas As Integer) As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            Dim cmd As String = "LY"
            ' The gas number is zero-padded to two characters, so gas 3 is sent as "03".
            Dim dat As String = CStr(gas).PadLeft(2, "0"c)
            Dim resp As String = ""
            Dim r As Integer
            Dim arr As String()
            Dim n As Integer

            r = MakeCmdStrAndSendCmdStr(cmd, "R", dat, EndCodeEOT, resp, 10, "02")
            If r <> 0 Then Return r

            resp = Mid(resp, 1, Len(resp) - 4)
            arr = Split(resp, ",")

            ' Field 2 gives one character per lower-limit channel and field 3 one per upper-limit
            ' channel; the loop counts come from the lengths of the Ch arrays.
            For n = 0 To m_LY.R.Lower.Ch.Length - 1
                m_LY.R.Lower.Ch(n) = Mid(arr(2), n + 1, 1)
            Next
            For n = 0 To m_LY.R.Upper.Ch.Length - 1
                m_LY.R.Upper.Ch(n) = Mid(arr(3), n + 1, 1)
            Next

            Return 0
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public ReadOnly Property SetConfirmationBeep(ByVal Index As Integer) As Integer
        Get
            Return Me.m_SetConfirmationBeep(Index)
        End Get
    End Property

    Public Function SetConfirmationBeepRead() As Integer

        Dim cmd As String
        Dim dat As String
        Dim resp As String
        Dim ret As Integer

        Try

            Me.m_ConfirmationBeep.Read = 0
            Me.m_CommTimeOut = g_Setting.TimeOutA

            cmd = "XB"
            dat = ""
            resp = ""
            ret = Me.MakeCmdStrAndSendCmdStr(cmd, "R", dat, EndCodeEOT, resp, 10, "02")
            If ret <> 0 Then Return ret

            ' The reply holds a one-digit type at offset 10 and two hex digits at 12. For example,
            ' "1,0A" gives type 1 and 10.
            Me.m_SetConfirmationBeep(0) = CInt(resp.Substring(10, 1))
            Me.m_SetConfirmationBeep(1) = CInt("&H" & resp.Substring(12, 2))

            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function

    Public Function SetConfirmationBeepWrite(ByVal typ As Integer, ByVal sec As Integer) As Integer

        Dim cmd As String
        Dim dat As String
        Dim resp As String
        Dim tmp As Integer
        Dim r As Integer

        Try

            Me.m_CommTimeOut = g_Setting.TimeOutA

            cmd = "XB"
            ' typ = 1 with sec = 10 gives "1,0A". sec must be 0 to 255 for the two-hex-digit field
            ' that the reply parse reads.
            dat = CStr(typ) & "," & Hex(sec).PadLeft(2, "0"c)
            resp = ""
            tmp = 1
            Do While True
                ' Retried until the echo at offset 10 matches dat, returning -5 after MaxRetry + 1
                ' sends.
                r = Me.MakeCmdStrAndSendCmdStr(cmd, "W", dat, EndCodeEOT, resp, 10, "02")
                If Not r = 0 Then Return r
                If dat = resp.Substring(10, dat.Length) Then
                    Exit Do
                End If
                If tmp > g_Setting.MaxRetry Then Return -5
                tmp += 1
            Loop

            m_SetConfirmationBeep(0) = CInt(resp.Substring(10, 1))
            m_SetConfirmationBeep(1) = CInt("&H" & resp.Substring(12, 2))
            Return 0
        Catch ex As Exception
            Return -9
        End Try

    End Function


    Public ReadOnly Property ClearNCI() As String
        Get
            Return Me.m_ClearNCI
        End Get
    End Property

    Public Function ClearNCIRead() As Integer

        Dim cmd As String
        Dim dat As String
        Dim resp As String
        Dim ret As Integer

        Try
            ' Three states: Nothing after other failures, "" when the send returns -3, and
            ' otherwise the single reply character.
            Me.m_ClearNCI = Nothing
            Me.m_CommTimeOut = g_Setting.TimeOutA

            cmd = "MX"
            dat = ""
            resp = ""
            ret = Me.MakeCmdStrAndSendCmdStr(cmd, "R", dat, EndCodeEOT, resp, 10, "02")
            If ret <> 0 Then
                If ret = -3 Then
                    Me.m_ClearNCI = ""
                End If
                Return ret
            End If

            ' On success the function ends without Return, so Visual Basic returns the Integer
            ' default 0.
            Me.m_ClearNCI = resp.Substring(10, 1)
        Catch ex As Exception
            Return -9
        End Try
    End Function


    Public ReadOnly Property NCItype() As Integer
        Get
            Return Me.m_NCItype
        End Get
    End Property

    Public Function NCItypeRead() As Integer

        Dim cmd As String
        Dim dat As String
        Dim resp As String
        Dim ret As Integer

        Try
            ' Reset to 0 before the send; a -3 result sets -1, and other failures leave 0.
            Me.m_NCItype = 0
            Me.m_CommTimeOut = g_Setting.TimeOutA

            cmd = "MY"
            dat = ""
            resp = ""
            ret = Me.MakeCmdStrAndSendCmdStr(cmd, "R", dat, EndCodeEOT, resp, 10, "02")
            If ret <> 0 Then
                If ret = -3 Then
                    Me.m_NCItype = -1
                End If
                Return ret
            End If

            Me.m_NCItype = CInt(resp.Substring(10, 1))
        Catch ex As Exception
            Return -9
        End Try

    End Function

    Public Function NCItypeWrite(ByVal dat As Integer) As Integer

        Dim cmd As String
        Dim buf As String
        Dim resp As String
        Dim ret As Integer

        Try
            Me.m_CommTimeOut = g_Setting.TimeOutA

            cmd = "MY"
            buf = CStr(CInt(dat))
            resp = ""
            ' No echo comparison or retry here; m_NCItype simply takes whatever digit the reply
            ' holds at offset 10.
            ret = Me.MakeCmdStrAndSendCmdStr(cmd, "W", buf, EndCodeEOT, resp, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            Me.m_NCItype = CInt(resp.Substring(10, 1))
        Catch ex As Exception
            Return -9
        End Try

    End Function


    Public ReadOnly Property NCIstatus() As String
        Get
            Return Me.m_NCIstatus
        End Get
    End Property

    Public Function NCIstatusRead() As Integer

        Dim cmd As String
        Dim dat As String
        Dim resp As String
        Dim ret As Integer

        Try
            ' Nothing after other failures, "-----" when the send returns -3, otherwise five
            ' characters from offset 10.
            Me.m_NCIstatus = Nothing
            Me.m_CommTimeOut = g_Setting.TimeOutA

            cmd = "MZ"
            dat = ""
            resp = ""
            ret = Me.MakeCmdStrAndSendCmdStr(cmd, "R", dat, EndCodeEOT, resp, 10, "02")
            If ret <> 0 Then
                If ret = -3 Then
                    Me.m_NCIstatus = "-----"
                End If
                Return ret
            End If

            Me.m_NCIstatus = resp.Substring(10, 5)
        Catch ex As Exception
            Return -9
        End Try
    End Function

    Public Function NCIstatusWrite(ByVal dat As String) As Integer

        Dim cmd As String
        Dim buf As String
        Dim resp As String
        Dim ret As Integer

        Try
            Me.m_CommTimeOut = g_Setting.TimeOutA

            cmd = "MZ"
            buf = CStr(dat)
            resp = ""
            ' Writes without an echo check; m_NCIstatus is refreshed from the reply.
            ret = Me.MakeCmdStrAndSendCmdStr(cmd, "W", buf, EndCodeEOT, resp, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            Me.m_NCIstatus = resp.Substring(10, 5)
        Catch ex As Exception
            Return -9
        End Try

    End Function

    Public Function BumpCondRead() As Integer
        Dim cmd As String
        Dim dat As String
        Dim resp As String
        Dim ret As Integer

        Try
            ' A fresh structure before the send means a failure leaves default fields rather than
            ' the previous values.
            m_BumpCond = New BaseCommunication.StructureCommandResponse40

            Me.m_CommTimeOut = g_Setting.TimeOutA

            cmd = "BU"
            dat = ""
            resp = ""
            ret = Me.MakeCmdStrAndSendCmdStr(cmd, "R", dat, EndCodeEOT, resp, 10, "02")
            If ret <> 0 Then Return ret

            ' Reply layout: three two-hex-digit fields at 10, 13 and 16, then one decimal digit at
            ' 19. For example, "1E,32,05,1" gives 30, 50, 5 and 1.
            m_BumpCond.BumpTime = CInt("&H" & resp.Substring(10, 2).Trim)
            m_BumpCond.threshold = CInt("&H" & resp.Substring(13, 2).Trim)
            m_BumpCond.BumpFailCalTime = CInt("&H" & resp.Substring(16, 2).Trim)
            m_BumpCond.BumpFailCal = CInt(resp.Substring(19, 1).Trim)

            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function


    Public Function BumpCondWrite(ByVal BumpTime As Integer,
                                        ByVal threshold As Integer,
                                        ByVal BumpFailCalTime As Integer,
                                        ByVal BumpFailCal As Integer) As Integer
        Dim cmd As String
        Dim dat As String
        Dim resp As String
        Dim ret As Integer

        Try

            m_BumpCond = New BaseCommunication.StructureCommandResponse40

            Me.m_CommTimeOut = g_Setting.TimeOutA

            cmd = "BU"
            ' Builds the same layout the reply is parsed with, so the first three values must be 0
            ' to 255 to fit two hex digits.
            dat = Hex(BumpTime).PadLeft(2, "0"c) & "," &
            Hex(threshold).PadLeft(2, "0"c) & "," &
            Hex(BumpFailCalTime).PadLeft(2, "0"c) & "," &
            CStr(BumpFailCal)

            resp = ""
            ret = Me.MakeCmdStrAndSendCmdStr(cmd, "W", dat, EndCodeEOT, resp, 10, "02")
            If ret <> 0 Then Return ret

            m_BumpCond.BumpTime = CInt("&H" & resp.Substring(10, 2).Trim)
            m_BumpCond.threshold = CInt("&H" & resp.Substring(13, 2).Trim)
            m_BumpCond.BumpFailCalTime = CInt("&H" & resp.Substring(16, 2).Trim)
            m_BumpCond.BumpFailCal = CInt(resp.Substring(19, 1).Trim)
            Return 0

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function


    Public Overrides Function BumpExec() As Integer
    End Function

    Public Overloads Function BumpExec(ByVal sensorValue() As Single) As Integer

        Dim cmd As String
        Dim dat As String
        Dim ret As Integer
        Dim resp As String
        Dim i As Integer
        Dim buf As String
        Dim wrk As String
        Dim sep As String
        Dim tmp As String

        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmd = "D2"

            ' The header is the cradle serial right-padded to 20 characters, a comma, and the
            ' threshold as an integer left-padded with spaces to two characters.
            dat = Cradle.SerialNumber.Read.PadRight(20) & "," &
            CStr(CInt(g_Setting.BumpTestThreshold)).PadLeft(2, " "c)

            buf = ""
            sep = ""
            resp = ""

            For i = 0 To SensorCmdCount - 1
                ' A value of -1 marks a sensor with no reading and is sent as eight asterisks.
                If sensorValue(i) = -1 Then
                    buf = buf & sep & "*".PadRight(8, "*"c)
                Else
                    ' The reading is formatted to eight characters using that sensor's decimal
                    ' point position from m_Point.
                    wrk = g_ClsOther.GasValueAtFormatSendPoint(True, sensorValue(i), m_Point.Read.Point(i), 8)
                    buf = buf & sep & wrk
                    ' Only sensors whose formatted value differs from "*****" get their mail entry
                    ' flagged, and only flagged entries receive the result copies below.
                    If wrk = "*****" Then
                    Else
                        m_SDMMailBump(i).Yes = True
                    End If
                End If
                sep = ","
            Next

            dat = dat & sep & buf

            ret = Me.MakeCmdStrAndSendCmdStr(cmd, "W", dat, EndCodeEOT, resp, 10, "02")
            If ret <> 0 Then
                Return ret
            End If

            ' One judge character per sensor sits at offsets 10 onward; flagged sensors also copy
            ' it to PassFail.
            For i = 1 To SensorCmdCount
                m_BumpResult.Read.judge(i - 1) = resp.Substring(10 + (i - 1), 1)
                If m_SDMMailBump(i - 1).Yes Then
                    m_SDMMailBump(i - 1).PassFail = m_BumpResult.Read.judge(i - 1)
                End If
            Next
            For i = 1 To SensorCmdCount
                ' Each sensor occupies an 18-character block with the result at 15 + k*18 and the
                ' test value 9 characters later. Sensor 0 uses 15–22 and 24–31, sensor 1 uses
                ' 33–40 and 42–49.
                tmp = resp.Substring(15 + (i - 1) * 18, 8)
                If tmp = enumGasEventNODATAStr Then
                    ' The no-data marker is stored as -10253 instead of being converted.
                    m_BumpResult.Read.result(i - 1) = -10253
                Else
                    m_BumpResult.Read.result(i - 1) = CSngComma(resp.Substring(15 + (i - 1) * 18, 8))
                End If
                If m_SDMMailBump(i - 1).Yes Then
                    m_SDMMailBump(i - 1).After_TestResult = m_BumpResult.Read.result(i - 1)
                End If

                tmp = resp.Substring(24 + (i - 1) * 18, 8)
                If tmp = enumGasEventNODATAStr Then
                    m_BumpResult.Read.test(i - 1) = -10253
                Else
                    m_BumpResult.Read.test(i - 1) = CSngComma(resp.Substring(24 + (i - 1) * 18, 8))
                End If
                If m_SDMMailBump(i - 1).Yes Then
                    m_SDMMailBump(i - 1).Before_TestGas = m_BumpResult.Read.test(i - 1)
                End If
            Next
            For i = 1 To SensorCmdCount
                ' Every sensor gets the same timestamp, the 12 yyMMddHHmmss characters at 87,
                ' which is 15 + 4*18, directly after four blocks.
                m_BumpResult.Read.execDate(i - 1) = yyMMddHHmmss2DateTime(resp.Substring(87, 12))

                If m_SDMMailBump(i - 1).Yes Then
                    m_SDMMailBump(i - 1).ResultTime = m_BumpResult.Read.execDate(i - 1)
                End If
            Next

            Return 0
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return -9
        End Try
    End Function
End Class
