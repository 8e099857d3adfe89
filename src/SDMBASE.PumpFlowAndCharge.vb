Option Explicit On

Imports DockingE2.General

Partial Public Class SDMBASE
    Inherits BaseCradle

#Region "Cradle Member Variables"
#End Region

    '*********************************************
    ''' <summary>
    ''' Balve pomp
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function BalvePompCradleWrite(ByVal value As Integer) As Integer
        Try
            ' Read is reset first so a failed exchange leaves 0 instead of the previous reply.
            m_BalvePompCradle.Read = 0

            ' Each command sets the shared m_CommTimeOut itself before sending instead of relying
            ' on the value left by whichever command ran last.
            m_CommTimeOut = g_Setting.TimeOutA
            Dim retVal As Integer
            Dim dat As String = ""
            Dim ret As Integer
            retVal = MakeCmdStrAndSendCmdStr("BP", "W", value, CONTROLCODE.EOT, dat, "01")
            If retVal <> 0 Then
                Return retVal
            End If

            ' Only the single character at index 10 is kept, with spaces trimmed.
            m_BalvePompCradle.Read = (dat.Substring(10, 1)).Trim

            Return 0

        Catch ex As Exception
            Return CMDEXECRESULT.OTHER_ERR
        End Try
    End Function
    '-----------------------------------------------------------
    ' Flow Threshold Value
    '-----------------------------------------------------------
    Public Overrides Function FlowValueThresholdRead() As Integer
        Dim res As Integer      'Function complete result
        Dim ret As Integer      'SendCmdStrB result
        Dim resData As String = ""   'RespData
        Dim reqData As String   'ReqData
        Dim isLive As Boolean       'Cradle Connection Status
        Dim loopOut As Integer      'Loop count for Ret = 5

        Try
            'Initialize
            m_FlowVolumeThreshold.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA

            ret = MakeCmdStrAndSendCmdStr("CP", "R", "", CONTROLCODE.EOT, resData, "01")
            If ret <> CMDEXECRESULT.SUCCESS Then
                'Response not received by cradle
                Return ret
            End If
            ' A failed exchange leaves Read at the 0 set above.
            m_FlowVolumeThreshold.Read = resData.Substring(10, 4)
            Return CMDEXECRESULT.SUCCESS
        Catch ex As Exception
            Return CMDEXECRESULT.OTHER_ERR
        End Try
    End Function

    ''' <summary>
    ''' Flow Threshold Value Write Command
    ''' </summary>
    ''' <param name="data">Flow Value</param>
    ''' <returns>0 - Success</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 
    ''' </history>
    Public Overrides Function FlowValueThresholdWrite(ByVal data As Integer) As Integer
        Dim res As Integer      'Function complete result
        Dim ret As Integer      'SendCmdStrB result
        Dim resData As String = ""   'RespData
        Dim reqData As String   'ReqData
        Dim isLive As Boolean       'Cradle Connection Status
        Dim loopOut As Integer      'Loop count for Ret = 5

        Try
            'Initialize
            m_FlowVolumeThreshold.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA

            ' PadLeft only widens: 75 goes out as "0075", while values of five or more digits are
            ' sent unpadded at full length. Read then holds the station's echo, not data.
            ret = MakeCmdStrAndSendCmdStr("CP", "W", data.ToString.PadLeft(4, "0"), CONTROLCODE.EOT, resData, "01")
            If ret <> CMDEXECRESULT.SUCCESS Then
                'Response not received by cradle
                Return ret
            End If
            m_FlowVolumeThreshold.Read = resData.Substring(10, 4)
            Return CMDEXECRESULT.SUCCESS
        Catch ex As Exception
            Return CMDEXECRESULT.OTHER_ERR
        End Try
    End Function

    ''ADD:20110623
    '-----------------------------------------------------------
    '  PUMP VOLTAGE READ
    '-----------------------------------------------------------
    Public ReadOnly Property PumpVoltage() As Integer()
        Get
            Return m_PumpVoltage
        End Get
    End Property
    ''' <summary>
    ''' PUMP VOLTAGE READ
    ''' 20110623
    ''' </summary>
    ''' <returns>0 - Success</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 
    ''' </history>
    Friend Function PumpVoltageRead() As Integer
        Dim res As Integer                      'Function complete result
        Dim ret As Integer                      'SendCmdStrB result
        Dim resData As String = "", reqData As String 'RespData,ReqData
        Dim arrData() As String                 'Response Data Array
        Dim ix As Integer                       'Loop counter for member variable 
        Try
            For ix = 0 To 3
                ' All four entries are preset to -1. A failed exchange leaves -1 everywhere, and a
                ' parse that stops partway leaves -1 in the entries not yet reached.
                m_PumpVoltage(ix) = -1
            Next

            m_CommTimeOut = g_Setting.TimeOutA

            'Make receive command string
            reqData = "D0"
            ret = MakeCmdStrAndSendCmdStr(reqData, "R", "", CONTROLCODE.EOT, resData, "01")
            If ret <> CMDEXECRESULT.SUCCESS Then
                'Response not received by cradle
                Return ret
            End If
            '-------String analysis and set to member variable-----
            resData = resData.Substring(10)
            ' The reply must carry at least four comma-separated fields; fewer makes arrData(ix)
            ' throw and the method returns OTHER_ERR.
            arrData = resData.Split(",")

            'Set to member variable from received char string
            For ix = 0 To 3
                ' Only the first four characters of each field are used, converted to Integer on
                ' assignment. "1234x" gives 1234, while a field under four characters throws.
                m_PumpVoltage(ix) = arrData(ix).Substring(0, 4)


            Next
            Return CMDEXECRESULT.SUCCESS
        Catch ex As Exception
            Return CMDEXECRESULT.OTHER_ERR
        End Try
    End Function


    ''' <summary>
    ''' PUMP VOLTAGE Set
    ''' 202101228</summary>
    ''' <param name="dat"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function PumpVoltageWrite(ByVal dat As Integer) As Integer
        Dim res As Integer                      'Function complete result
        Dim ret As Integer                      'SendCmdStrB result
        Dim resData As String = "", reqData As String 'RespData,ReqData
        Dim arrData() As String                 'Response Data Array
        Dim ix As Integer                       'Loop counter for member variable 
        Try
            For ix = 0 To 3
                m_PumpVoltage(ix) = -1
            Next
            m_CommTimeOut = g_Setting.TimeOutA

            'Make receive command string
            reqData = "D0"


            ' The value is padded to four digits as in the other writes, and the reply is parsed
            ' as in PumpVoltageRead. m_PumpVoltage therefore holds what the station returned, not
            ' dat.
            ret = MakeCmdStrAndSendCmdStr(reqData, "W", dat.ToString.PadLeft(4, "0"), CONTROLCODE.EOT, resData, "01")


            If ret <> CMDEXECRESULT.SUCCESS Then
                'Response not received by cradle
                Return ret
            End If
            '-------String analysis and set to member variable-----
            resData = resData.Substring(10)
            arrData = resData.Split(",")

            'Set to member variable from received char string
            For ix = 0 To 3
                m_PumpVoltage(ix) = arrData(ix).Substring(0, 4)
            Next
            Return CMDEXECRESULT.SUCCESS
        Catch ex As Exception
            Return CMDEXECRESULT.OTHER_ERR
        End Try
    End Function
    'ADD 20110623

    '-----------------------------------------------------------
    ''' <summary>
    ''' Flow Value Read
    ''' </summary>
    ''' <returns>0 - Success</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 
    ''' </history>
    Overrides Function FlowVolumeRead() As Integer
        Dim res As Integer      'Function complete result
        Dim ret As Integer      'SendCmdStrB result
        Dim resData As String = ""   'RespData
        Dim reqData As String   'ReqData
        Dim isLive As Boolean       'Cradle Connection Status
        Dim loopOut As Integer      'Loop count for Ret = 5

        Try
            'Initialize
            m_FlowVolume.Read = 0
            m_CommTimeOut = g_Setting.TimeOutA

            ret = MakeCmdStrAndSendCmdStr("DD", "R", "", CONTROLCODE.EOT, resData, "01")
            If ret <> CMDEXECRESULT.SUCCESS Then
                'Response not received by cradle
                Return ret
            End If
            m_FlowVolume.Read = resData.Substring(10, 4)
            Return CMDEXECRESULT.SUCCESS
        Catch ex As Exception
            Return CMDEXECRESULT.OTHER_ERR
        End Try
    End Function
    '-----------------------------------------------------------
    ' MAGNSET ON/OFF
    '-----------------------------------------------------------
    Friend Function MagnetON(ByVal data As Integer) As Integer

        Dim res As Integer      'Function complete result
        Dim ret As Integer      'SendCmdStrB result
        Dim resData As String = ""   'RespData
        Dim reqData As String   'ReqData
        Dim isLive As Boolean       'Cradle Connection Status
        Dim loopOut As Integer      'Loop count for Ret = 5

        Try
            'Initialize

            m_CommTimeOut = g_Setting.TimeOutA

            ret = MakeCmdStrAndSendCmdStr("EO", "W", data, CONTROLCODE.EOT, resData, "01")
            ' Only the exchange result is checked; the reply content is not inspected.
            If ret = CMDEXECRESULT.SUCCESS Then
                Return CMDEXECRESULT.SUCCESS
            End If
            Return ret
        Catch ex As Exception
            Return CMDEXECRESULT.OTHER_ERR
        End Try
    End Function
    '--
    '-----------------------------------------------------------
    ' Instrument Display Data Read
    '-----------------------------------------------------------
    Friend Overrides Function InstrumentDisplayRead() As Integer
        Dim ret As Integer
        Dim retData As String = ""
        Try

            'コマンド送信
            m_CommTimeOut = g_Setting.TimeOutA
            ret = MakeCmdStrAndSendCmdStr("EX", "R", "", CONTROLCODE.EOT, retData, "01")
            If ret <> CMDEXECRESULT.SUCCESS Then
                Return ret
            End If
            ' The first ten characters and the last four are dropped, so a 30-character reply
            ' gives 16 characters of display data. A reply shorter than 14 characters makes the
            ' length negative and ends in OTHER_ERR.
            m_InstrumentDisplayData = retData.Substring(10, Len(retData) - 14)
            Return CMDEXECRESULT.SUCCESS
        Catch ex As Exception
            Return CMDEXECRESULT.OTHER_ERR
        End Try
    End Function


    '-----------------------------------------------------------
    ' Display Refresh
    '-----------------------------------------------------------
    '2013/06/17
    Friend Overrides Function RefreshDisplay(Optional ByVal dat As String = "01") As Integer
        Dim cmdStr As String                    'Command string prepared for sending
        Dim ret As Integer                      'SendCmdStrB function result
        Dim retData As String = ""              'ReqData, ResponseData
        Dim loopCnt As Integer                  'Loop counter

        Try

            'Make receive command string
            m_CommTimeOut = g_Setting.TimeOutA
            cmdStr = "EX"

            'Send CmdStr to cradle and receive response
            loopCnt = 1
            ' Repeats while the character at index 10 is not ACK, up to MaxRetry + 1 sends, then
            ' returns -5. An exchange failure returns immediately.
            Do While True
                ret = MakeCmdStrAndSendCmdStr(cmdStr, "W", dat, CONTROLCODE.EOT, retData, "01")
                If ret <> CMDEXECRESULT.SUCCESS Then
                    Return ret
                End If
                If CONTROLCODE.ACK = retData.Substring(10, 1) Then
                    Exit Do
                End If
                If loopCnt > g_Setting.MaxRetry Then
                    Return -5
                End If
                loopCnt += 1
            Loop
            ' This 500 ms pause blocks the calling thread after the ACK and before success is
            ' returned. No failure path reaches it.
            System.Threading.Thread.Sleep(500)
            Return CMDEXECRESULT.SUCCESS
        Catch ex As Exception
            Return CMDEXECRESULT.OTHER_ERR
        End Try
    End Function
    '--
    '-----------------------------------------------------------
    ' A/D Value Read
    '-----------------------------------------------------------
    Overrides Function ADValueRead() As Integer
        Dim cmdStr As String                    'CmdStr to send
        Dim ret As Integer                      'SendCmdStrB result
        Dim resData As String = "", reqData As String  'RespData ReqData
        Dim arrData() As String                 'Response data array
        Dim ix As Integer                       'Loop counter for member variable 

        Try

            'Make receive command string
            m_CommTimeOut = g_Setting.TimeOutA
            cmdStr = "HA"
            'Send CmdStr to cradle and receive response
            ret = MakeCmdStrAndSendCmdStr(cmdStr, "R", "", CONTROLCODE.EOT, resData, "01")
            If ret <> CMDEXECRESULT.SUCCESS Then
                Return ret
            End If

            '-------String analysis and set to member variable-----
            resData = resData.Substring(10)
            arrData = resData.Split(",")
            'Set to member variable from received char string
            For ix = 0 To 10
                ' Channels 0 to 10 take the first eleven fields. CUInt throws on negative or
                ' non-numeric text, and a throw leaves the channels parsed so far in place.
                m_ADValue.Read.Ch(ix) = CUInt(arrData(ix))
            Next
            ' The twelfth field gives m_CoverLever from its first four characters. Mid returns
            ' fewer characters for a shorter field instead of throwing.
            m_CoverLever = Mid(arrData(11), 1, 4)
            Return CMDEXECRESULT.SUCCESS
        Catch ex As Exception
            Return CMDEXECRESULT.OTHER_ERR
        End Try
    End Function

    '--
    '-----------------------------------------------------------
    ' Date Time
    '-----------------------------------------------------------
    Public Property DateTime() As DateTime
        Get
            Return m_DateTime
        End Get
        Set(ByVal value As DateTime)
            m_DateTime = value
        End Set
    End Property

    Friend Function DateTimeRead() As Integer
        Dim res As Integer          'Function complete result
        Dim ret As Integer          'SendCmdStrB result
        Dim resData As String = ""  'RespData
        Dim reqData As String       'ReqData
        Dim singleData As String    'Single Data 
        Dim loopCnt As Integer      'Loop count for ret = 5
        Dim loopOut As Integer

        Try
            'Initialize
            m_DateTime = Nothing
            ' m_DateTime was set to Nothing, which for DateTime is the minimum value. It stays
            ' that way when the exchange fails, which keeps it distinct from the fallback returned
            ' for an unparsable date.
            m_CommTimeOut = g_Setting.TimeOutA
            'Make receive command string
            ret = MakeCmdStrAndSendCmdStr("HC", "R", "", CONTROLCODE.EOT, resData, "01")
            If ret <> CMDEXECRESULT.SUCCESS Then
                'Cradle communication not successful
                Return ret
            End If
            ' Twelve characters from index 10, in yyMMddHHmmss order.
            Dim date_text As String = resData.Substring(10, 12)
            m_DateTime = yyMMddHHmmss2DateTime(date_text)
            Return CMDEXECRESULT.SUCCESS
        Catch ex As Exception
            Return CMDEXECRESULT.OTHER_ERR
        End Try
    End Function

    Friend Function DateTimeWrite(ByVal data As DateTime) As Integer
        Dim ret As Integer          'SendCmdStrB result
        Dim resData As String = ""  'RespData

        Try
            'Initialize
            m_DateTime = Nothing
            ' The argument goes out as twelve digits with a two-digit year, so the year is taken
            ' modulo 100 by the format.
            m_CommTimeOut = g_Setting.TimeOutA
            'Make send command string
            ret = MakeCmdStrAndSendCmdStr("HC", "W", Format(data, "yyMMddHHmmss"), CONTROLCODE.EOT, resData, "01")
            If ret <> CMDEXECRESULT.SUCCESS Then
                'Cradle communication not successful
                Return ret
            End If
            ' The stored value is the date the station echoes back, not the data argument.
            Dim date_text As String = resData.Substring(10, 12)
            m_DateTime = yyMMddHHmmss2DateTime(date_text)
            Return CMDEXECRESULT.SUCCESS
        Catch ex As Exception
            Return CMDEXECRESULT.OTHER_ERR
        End Try
    End Function

    '2011/03/030 -Date: Date Txt To Time--
    Function yyMMddHHmmss2DateTime(ByVal dateTimeStr As String) As DateTime
        ' Expects at least twelve digits in yyMMddHHmmss order; any characters after them are
        ' ignored. The two-digit year gets "20" in front, so years run 2000 to 2099. Short or
        ' non-numeric text, or a field out of range such as month 13 or hour 24, returns the
        ' fallback below instead of throwing.
        Try

            'ex. dateTimeStr = 101101183101
            Dim yearStr As String = "20" + dateTimeStr.Substring(0, 2)
            Dim monthStr As String = dateTimeStr.Substring(2, 2)
            Dim dayStr As String = dateTimeStr.Substring(4, 2)
            Dim hourStr As String = dateTimeStr.Substring(6, 2)
            Dim minuteStr As String = dateTimeStr.Substring(8, 2)
            Dim secondStr As String = dateTimeStr.Substring(10, 2)
            Dim time As New DateTime(CInt(yearStr), CInt(monthStr), CInt(dayStr), CInt(hourStr), CInt(minuteStr), CInt(secondStr))
            Return time
        Catch ex As Exception
            ' Every parse failure gives this same fixed value, so callers detect a bad station
            ' date by comparing against it.
            Return New DateTime(1900, 01, 01, 0, 0, 0)
        End Try

    End Function
    '--
    '-----------------------------------------------------------
    ' Charge States
    '-----------------------------------------------------------
    Overrides Function ChargeStateRead() As Integer


        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmdStr As String
            Dim retData As String = ""
            cmdStr = "JB"
            ' After a successful exchange, the previous State is copied to LastState before State
            ' is replaced, so the two stay one poll apart. If the state character is not a digit,
            ' CInt throws after that copy and both hold the same value.
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmdStr, "R", "", CONTROLCODE.EOT, retData, "01")
            If ret <> CMDEXECRESULT.SUCCESS Then
                'cradle communication not successful
                Return ret
            End If

            ' Its successfull
            m_ChargeState.LastState = m_ChargeState.State
            m_ChargeState.State = CInt(retData.Substring(10, 1))
            ' The character at index 11 is skipped. The four characters from index 12 are hex
            ' digits, and the "&H" prefix marks them as hexadecimal for VB conversion, so "&H003C"
            ' converts to 60.
            m_ChargeState.Sec = "&H" & retData.Substring(12, 4)

            Return CMDEXECRESULT.SUCCESS
        Catch ex As Exception
            g_AppLog.WriteLine(DockingE2.General.AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            Return CMDEXECRESULT.OTHER_ERR
        End Try

    End Function
    '--
    '-----------------------------------------------------------
    ' Charge Start
    '-----------------------------------------------------------
    Overrides Function ChargeStart() As Integer
        Dim cmdStr As String                    'CmdStr to send
        Dim ret As Integer                      'SendCmdStrB result
        Dim reqData As String, resData As String = "" 'RespData ReqData
        Dim loopCnt As Integer                  'Loop counter

        Try

            'Make receive command string
            m_CommTimeOut = g_Setting.TimeOutA
            cmdStr = "JB"
            reqData = ""


            'Send CmdStrReq to cradle and receive CmdStrResp
            loopCnt = 1
            ' At most MaxRetry + 1 exchanges are made. loopCnt starts at 1 and is only compared
            ' after a mismatched reply, so MaxRetry = 3 allows four sends before -5. A failed
            ' exchange returns at once and is never retried.
            Do While True
                ret = MakeCmdStrAndSendCmdStr(cmdStr, "S", reqData, CONTROLCODE.EOT, resData, "01")
                If ret <> CMDEXECRESULT.SUCCESS Then
                    Return ret
                End If

                ' reqData is empty, so Substring(10, 0) matches any reply of at least ten
                ' characters, and this loop ends after the first successful exchange.
                If reqData = resData.Substring(10, reqData.Length) Then
                    'Success
                    Exit Do
                End If
                If loopCnt > g_Setting.MaxRetry Then
                    Return -5
                End If
                loopCnt += 1
            Loop

            Return CMDEXECRESULT.SUCCESS
        Catch ex As Exception
            Return CMDEXECRESULT.OTHER_ERR
        End Try
    End Function
    '--
    ''' <summary>
    ''' Charge Stop
    ''' </summary>
    ''' <returns>0 - Success</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 
    ''' </history>
    Overrides Function ChargeStop() As Integer
        Dim res As Integer      'Function complete result
        Dim ret As Integer      'SendCmdStrB result
        Dim resData As String = ""   'RespData
        Dim reqData As String   'ReqData
        Dim isLive As Boolean       'Cradle Connectino Status
        Dim loopCnt As Integer      'Loop count for ret = 5

        Try
            'Initialize
            m_CommTimeOut = g_Setting.TimeOutA

            'Make receive command string
            reqData = ""
            'Send CmdStrReq to cradle and receive CmdStrResp
            loopCnt = 1
            Do While True
                ' Same retry count and empty echo check as ChargeStart.
                ret = MakeCmdStrAndSendCmdStr("JB", "E", reqData, CONTROLCODE.EOT, resData, "01")
                If ret <> CMDEXECRESULT.SUCCESS Then
                    'Response not received by cradle
                    Return ret
                End If
                If reqData = resData.Substring(10, reqData.Length) Then
                    'If response from cradle is success then retData = reqData
                    'Function successfully completed
                    Exit Do
                End If
                If loopCnt > g_Setting.MaxRetry Then
                    Return -5
                End If
                loopCnt += 1

            Loop
            Return CMDEXECRESULT.SUCCESS
        Catch ex As Exception
            Return CMDEXECRESULT.OTHER_ERR
        End Try
    End Function
    Public ReadOnly Property KeyStatus() As Integer
        Get
            Return m_KeyStatus
        End Get

    End Property

    Public Function KeyStatusRead() As Integer
        Try

            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmdStr As String
            Dim retData As String = ""
            cmdStr = "KY"
            ' On success the two characters at index 10 are read as hex, so m_KeyStatus ranges 0
            ' to 255 and "1F" gives 31. It is not reset first, so a failed exchange leaves the
            ' previous value.
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmdStr, "R", "", CONTROLCODE.EOT, retData, "01")
            If ret <> CMDEXECRESULT.SUCCESS Then
                'cradle communication not successful
                Return ret
            End If

            ' Its successfull
            m_KeyStatus = CInt("&H" & retData.Substring(10, 2))
            Return CMDEXECRESULT.SUCCESS
        Catch ex As Exception
            Return CMDEXECRESULT.OTHER_ERR
        End Try
    End Function
    '- PC disp
    '-----------------------------------------------------------
    ' PCDisp (for waiting screen on the cradle to be draw from PC application)
    '-----------------------------------------------------------
    Friend Function PCDisp(ByVal mode As Boolean) As Integer
        Dim res As Integer      'Function complete result
        Dim ret As Integer      'SendCmdStrB result
        Dim resData As String = ""   'RespData
        Dim reqData As String   'ReqData
        Dim isLive As Boolean       'Cradle Connectino Status

        ' m_PCDisp is cleared before sending, so any failure, including a reply without ACK,
        ' leaves it False even when it was True before.
        Try
            'MAKE member variable = false(REG.126)
            m_PCDisp = False

            'Initialize
            m_CommTimeOut = g_Setting.TimeOutA

            'Send CmdStrReq to cradle and receive CmdStrResp

            If mode Then
                ' mode True sends "S" and False sends "E"; both expect ACK at index 10.
                ret = MakeCmdStrAndSendCmdStr("PC", "S", "", CONTROLCODE.EOT, resData, "01")
            Else
                ret = MakeCmdStrAndSendCmdStr("PC", "E", "", CONTROLCODE.EOT, resData, "01")
            End If
            If ret <> CMDEXECRESULT.SUCCESS Then
                'Response not received by cradle
                Return ret
            End If

            ' Any character other than ACK returns -5 rather than a CMDEXECRESULT value.
            If resData.Substring(10, 1) = CONTROLCODE.ACK Then
                'Success
                If mode Then
                    m_PCDisp = True
                Else
                    m_PCDisp = False
                End If
                Return CMDEXECRESULT.SUCCESS
            Else
                'Something wrong
                Return -5
            End If
        Catch ex As Exception
            Return CMDEXECRESULT.OTHER_ERR
        End Try
    End Function

    Public ReadOnly Property FlowZero() As Integer
        Get
            Return m_FlowZero
        End Get
    End Property

    Friend Function FlowZeroRead() As Integer
        Dim res As Integer          'Function complete result
        Dim ret As Integer          'SendCmdStrB result
        Dim resData As String = ""  'RespData
        Dim reqData As String       'ReqData
        Dim singleData As String    'Single Data 
        Dim loopCnt As Integer      'Loop count for ret = 5
        Dim loopOut As Integer

        Try
            'Initialize
            m_FlowZero = -1
            ' -1 marks FlowZero as not read. It stays when the exchange fails or the field does
            ' not convert.
            m_CommTimeOut = g_Setting.TimeOutA
            'Make receive command string
            ret = MakeCmdStrAndSendCmdStr("PS", "R", "", CONTROLCODE.EOT, resData, "01")
            If ret <> CMDEXECRESULT.SUCCESS Then
                ''Cradle communication not successful
                Return ret
            End If

            ''Others successfully completed
            m_FlowZero = CInt(resData.Substring(10, 4))
            Return CMDEXECRESULT.SUCCESS
        Catch ex As Exception
            Return CMDEXECRESULT.OTHER_ERR
        End Try
    End Function

    '--
    '-----------------------------------------------------------
    ' Set FlowZero
    '-----------------------------------------------------------
    Friend Function FlowZeroWrite(ByVal data As Integer) As Integer
        Dim res As Integer          'Function complete result
        Dim ret As Integer          'SendCmdStrB result
        Dim resData As String = ""  'RespData
        Dim reqData As String       'ReqData
        Dim loopOut As Integer      'Loop counter for ret = 5

        Try
            'Initialize
            m_FlowZero = -1
            ' Same -1 rule as FlowZeroRead. The value sent is padded, 75 going out as "0075", and
            ' m_FlowZero then holds the echoed value.
            m_CommTimeOut = g_Setting.TimeOutA

            'Make reqData
            ret = MakeCmdStrAndSendCmdStr("PS", "W", data.ToString.PadLeft(4, "0"), CONTROLCODE.EOT, resData, "01")
            If ret <> CMDEXECRESULT.SUCCESS Then
                ''Cradle non-communication
                Return ret
            End If

            ''Others: successfully complatet
            m_FlowZero = CInt(resData.Substring(10, 4))
            Return CMDEXECRESULT.SUCCESS
        Catch ex As Exception
            Return CMDEXECRESULT.OTHER_ERR
        End Try
    End Function

    '-----------------------------------------------------------
    ' FlowBase
    '-----------------------------------------------------------
    Public ReadOnly Property FlowBase() As Integer
        Get
            Return m_FlowBase
        End Get
    End Property

    Friend Function FlowBaseRead() As Integer
        Dim res As Integer          'Function complete result
        Dim ret As Integer          'SendCmdStrB result
        Dim resData As String = ""  'RespData
        Dim reqData As String       'ReqData
        Dim singleData As String    'Single Data 
        Dim loopCnt As Integer      'Loop count for ret = 5
        Dim loopOut As Integer

        Try
            'Initialize
            m_FlowBase = -1
            ' -1 marks FlowBase as not read, and it stays when the exchange fails or the field
            ' does not convert.
            m_CommTimeOut = g_Setting.TimeOutA
            'Make receive command string
            ret = MakeCmdStrAndSendCmdStr("PZ", "R", "", CONTROLCODE.EOT, resData, "01")
            If ret <> CMDEXECRESULT.SUCCESS Then
                ''Cradle communication not successful
                Return ret
            End If

            ''Others successfully completed
            m_FlowBase = CInt(resData.Substring(10, 4))
            Return CMDEXECRESULT.SUCCESS
        Catch ex As Exception
            Return CMDEXECRESULT.OTHER_ERR
        End Try
    End Function

#Region "Cradle LED Command"

    ''' <summary>
    ''' Station numbering of the LED positions, sent on the wire in place of EnumLEDPosition values.
    ''' </summary>
    Private Enum EnumLEDPosition3R
        POWER = 0
        COPY = 1
        CAL = 2
        BUMP = 3
        ALARM = 4
    End Enum

    ''' <summary>
    ''' A position not listed falls out of the Select and returns the default 0, which is POWER.
    ''' </summary>
    Private Function PosChange(ByVal position As EnumLEDPosition) As EnumLEDPosition3R
        Select Case position
            Case EnumLEDPosition.POWER
                Return EnumLEDPosition3R.POWER
            Case EnumLEDPosition.COPY
                Return EnumLEDPosition3R.COPY
            Case EnumLEDPosition.CAL
                Return EnumLEDPosition3R.CAL
            Case EnumLEDPosition.BUMP
                Return EnumLEDPosition3R.BUMP
            Case EnumLEDPosition.ALARM
                Return EnumLEDPosition3R.ALARM
        End Select
    End Function

    '-----------------------------------------------------------
    ' CradleLED Read
    '-----------------------------------------------------------
    Public Overrides Function CradleLEDRead(ByVal position As EnumLEDPosition) As Integer
        Dim res As Integer      'Function complete result
        Dim ret As Integer      'SendCmdStrB result
        Dim resData As String = ""   'RespData
        Dim reqData As String   'ReqData
        Dim isLive As Boolean       'Cradle Connectino Status

        Try
            'Initialize
            m_CradleLED.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA

            'Make receive command string
            ret = MakeCmdStrAndSendCmdStr("RK", "R", PosChange(position), CONTROLCODE.EOT, resData, "01")
            If ret <> CMDEXECRESULT.SUCCESS Then
                'cradle communication not successful
                Return ret
            End If

            ' The position goes out as its station number. The single reply character at index 10
            ' must be a digit, or CShort throws and Read stays Nothing.
            m_CradleLED.Read = CShort(resData.Substring(10, 1))
            Return CMDEXECRESULT.SUCCESS

        Catch ex As Exception
            Return CMDEXECRESULT.OTHER_ERR
        End Try
    End Function

    '-----------------------------------------------------------
    ' CradleLED Write
    '-----------------------------------------------------------
    Public Overrides Function CradleLEDWrite(ByVal Led As EnumLED, ByVal position As EnumLEDPosition) As Integer
        Dim cmdStr As String                    'CmdStr to send
        Dim ret As Integer                      'SendCmdStrB result
        Dim resData As String = "", reqData As String  'RespData ReqData
        Dim loopCnt As Integer                  'Receive not successful count
        Try

            m_CradleLED.Read = Nothing
            'Make receive command string
            m_CommTimeOut = g_Setting.TimeOutA
            cmdStr = "RK"

            'Send CmdStr to cradle and receive response
            reqData = PosChange(position) & "," & CInt(Led)

            ' reqData is "<position>,<led>" with both enums concatenated as numbers, so CAL with
            ' an Led value of 1 gives "2,1". Sends repeat until the reply echoes it from index 10,
            ' at most MaxRetry + 1 times, then -5.
            loopCnt = 1
            Do While True
                ret = MakeCmdStrAndSendCmdStr(cmdStr, "W", reqData, CONTROLCODE.EOT, resData, "01")
                If ret <> CMDEXECRESULT.SUCCESS Then
                    'cradle communication not successful
                    Return ret
                End If
                If reqData = resData.Substring(10, reqData.Length) Then
                    'Cradle communication successful
                    Exit Do
                End If
                'Cradle communication NOT successful yet
                If loopCnt > g_Setting.MaxRetry Then
                    'Reach the limit
                    Return -5
                End If
                loopCnt += 1
            Loop
            'When comes here, communication is successful
            m_CradleLED.Read = resData.Substring(10, 1)
            Return CMDEXECRESULT.SUCCESS

        Catch ex As Exception
            Return CMDEXECRESULT.OTHER_ERR
        End Try
    End Function
#End Region

#Region "ReGet"
    ''================================================================================
    ''   名称：再取得コマンド
    ''   機能：computer内部データ全データを再取得する。
    ''   返り：Enum
    ''         SUCCESS
    ''         CRC_ERROR
    ''         TIMEOUT_ERROR
    ''         CRADLE_OUT
    ''         OTHER_ERR
    ''================================================================================
    Friend Overrides Function ReGet() As Integer
        Dim ret As Integer
        Dim data As String
        Dim respData As String = ""
        Dim res As Integer
        Try

            'Set Timeout A
            m_CommTimeOut = g_Setting.TimeOutA
            'Make receive command string
            ret = MakeCmdStrAndSendCmdStr("RS", "W", "", CONTROLCODE.EOT, respData, "01")

            If ret <> CMDEXECRESULT.SUCCESS Then
                'Cradle communication not successful
                Return ret
            End If
            '* STX処理を抜きます *
            If respData.Substring(10, 1) = CONTROLCODE.ACK Then
                ' ACK at index 10 is success. Any other character returns -3, not the -5 used by
                ' the other ACK checks.
                Return CMDEXECRESULT.SUCCESS
            Else
                'Something wrong
                Return -3
            End If
        Catch ex As Exception
            Return CMDEXECRESULT.OTHER_ERR
        End Try
    End Function
#End Region

#Region "Electric Magnetic Valve Control"

    Public Overrides Function ElectromagneticValveControlRead() As Integer
        Dim cmdStr As String                    'CmdStr to send
        Dim ret As Integer                      'SendCmdStrB result
        Dim resData As String = "", reqData As String  'RespData ReqData
        Dim arrData() As String                 'Response data array
        Dim ix As Integer                       'Loop counter for member variable 

        Try

            'Initialize
            m_ElectromagneticValveControl.Read = Nothing

            'Make receive command string
            m_CommTimeOut = g_Setting.TimeOutA

            'Send CmdStr to cradle and receive response
            ret = MakeCmdStrAndSendCmdStr("SV", "R", "", CONTROLCODE.EOT, resData, "01")
            If ret <> CMDEXECRESULT.SUCCESS Then
                Return ret
            End If
            ' Unlike the other reads, the whole reply is stored, including the ten characters
            ' before the data field.
            m_ElectromagneticValveControl.Read = resData


            Return CMDEXECRESULT.SUCCESS
        Catch ex As Exception
            Return CMDEXECRESULT.OTHER_ERR
        End Try
    End Function
    Public Overrides Function ElectromagneticValveControlWrite(ByVal valveOpenFlag As Integer) As Integer
        Dim cmdStr As String                    'CmdStr to send
        Dim ret As Integer                      'SendCmdStrB result
        Dim resData As String = "", reqData As String  'RespData ReqData
        Dim arrData() As String                 'Response data array
        Dim ix As Integer                       'Loop counter for member variable 
        Dim loopCnt As Integer                  '満1回ループ用

        Try

            'Make receive command string
            m_CommTimeOut = g_Setting.TimeOutA

            m_ElectromagneticValveControl.Write = Nothing
            cmdStr = "SV"

            'Send CmdStr to cradle and receive response
            reqData = CStr(valveOpenFlag)

            loopCnt = 1
            Do While True
                ret = MakeCmdStrAndSendCmdStr(cmdStr, "W", reqData, CONTROLCODE.EOT, resData, "01")
                If ret <> CMDEXECRESULT.SUCCESS Then
                    'cradle communication not successful
                    Return ret
                End If
                ' reqData is valveOpenFlag as decimal text. The reply must echo it from index 10,
                ' with at most MaxRetry + 1 sends before -5.
                If reqData = resData.Substring(10, reqData.Length) Then
                    'communication successful
                    Exit Do
                End If
                'communication unsuccessful
                If loopCnt > g_Setting.MaxRetry Then
                    'Reach the limit
                    Return -5
                End If
                loopCnt += 1
            Loop
            ' Write holds the full reply, header included. It stays Nothing when the write fails,
            ' because it was cleared before sending.
            m_ElectromagneticValveControl.Write = resData
            Return CMDEXECRESULT.SUCCESS

        Catch ex As Exception
            Return CMDEXECRESULT.OTHER_ERR
        End Try
    End Function

#End Region

#Region "Flow Completion"
    Public Property TroubleStatus() As String
        Get
            Return m_TD
        End Get
        Set(ByVal value As String)
            m_TD = value
        End Set
    End Property
    Friend Function TroubleStatusRead() As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmdStr As String
            Dim retData As String = ""
            cmdStr = "TD"

            ' On success, m_TD joins the four characters at index 10 and the eight at index 15
            ' with a comma, skipping index 14, so the reply must be at least 23 characters. m_TD
            ' keeps its previous value on any failure.
            Dim ret As Integer = MakeCmdStrAndSendCmdStr(cmdStr, "R", "", CONTROLCODE.EOT, retData, "01")
            If ret <> CMDEXECRESULT.SUCCESS Then
                'cradle communication not successful
                Return ret
            End If

            ' Its successfull
            m_TD = retData.Substring(10, 4) & "," & retData.Substring(15, 8)
            Return CMDEXECRESULT.SUCCESS
        Catch ex As Exception
            Return CMDEXECRESULT.OTHER_ERR
        End Try
    End Function


    Public Function SolenoidTypeRead() As Integer
        Try
            m_SolenoidCount = 0
            m_CommTimeOut = g_Setting.TimeOutA
            Dim cmdStr As String = "UV"
            Dim resData As String = ""
            Dim ret As Integer

            ret = MakeCmdStrAndSendCmdStr(cmdStr, "R", "", CONTROLCODE.EOT, resData, "01")
            If ret <> CMDEXECRESULT.SUCCESS Then
                'cradle communication not successful
                Return ret
            End If
            ' Only the single character at index 10 is taken, so the count is one digit.
            ' m_SolenoidCount stays at the 0 set above unless IsNumericComma accepts that
            ' character.
            If IsNumericComma(resData.Substring(10, 1)) = True Then
                m_SolenoidCount = resData.Substring(10, 1)
            End If

            Return CMDEXECRESULT.SUCCESS
        Catch ex As Exception

            Return CMDEXECRESULT.OTHER_ERR
        End Try
    End Function

#End Region


End Class
