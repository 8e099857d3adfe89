' Implements the device's calibration, parts-date and identity commands as text request/response
' exchanges. Each method sets the comm timeout and picks a two-letter command with a status
' letter: "R" in the read methods, "W" in the writes and "C" in the checks. It builds any payload
' text, hands it to MakeCmdStrAndSendCmdStr, then cuts fixed-width fields out of sRcvData,
' starting at character 10, into the member structures that the properties and later calls read. A
' nonzero result from the send is returned unchanged. Any exception, including a Substring past
' the end of a short response, becomes INTERNALERROR. Most writes that take a value compare the
' echoed payload with what was sent and resend until it matches or the retry limit gives
' VERIFY_ERROR. GasCalibrationWrite2 sets per-slot flags that GasCalibrationCheck reads
' afterwards.
Option Strict Off
Option Explicit On

Imports DockingE2.General
Imports DockingE2.Communication

Partial Public Class GW3
    Inherits BaseDevice

    '-------------------------------------------------------------------
    ' Device Dependent Member Variables
    '-------------------------------------------------------------------

    '------------------------------------------------
    'Purpose : Zero Calibration Read
    'Inputs  : 
    'Outputs :            
    'Notes   : 
    'Return  : 0 
    '                    If <>0  then error code
    'Modify  : 07/02/06 ******* ADD *************
    '          08/08/06
    '------------------------------------------------
    Public Overrides Function ZeroCalibrationRead() As Integer
        ' Reads the stored zero calibration with one "SZ" read exchange and unpacks three values
        ' per sensor command slot into m_ZeroCalibration.Read.SensorValue, so slot i fills entries
        ' 3i to 3i+2. The first two values of each block are converted as hexadecimal text and the
        ' third as signed decimal text. A response too short for every block makes Substring
        ' throw, so INTERNALERROR is returned after the earlier slots have already been
        ' overwritten.
        Dim i As Integer
        Dim cmdStr As String
        Dim sSndData As String
        Dim sRcvData As String
        Dim rtn As Integer
        Dim tmp As String
        Dim status As String
        Try
            ' Every exchange in this file sets the timeout field first, and always from TimeOutA.
            m_CommTimeOut = g_Setting.TimeOutA

            cmdStr = "SZ"
            status = "R"
            sSndData = ""
            sRcvData = ""

            ' No payload is sent. EOT, 10 and "02" are passed the same way by every method here.
            ' On a nonzero result the send's code is returned and no cached value is touched.
            rtn = MakeCmdStrAndSendCmdStr(cmdStr, status, sSndData, EOT, sRcvData, 10, "02")
            If rtn <> eError.NONE Then
                ZeroCalibrationRead = rtn
                Exit Function
            End If

            'MAP SDM
            For i = 0 To SensorCmdCount - 1
                Dim j As Integer
                For j = 1 To 2
                    ' Each value is 8 hex characters on a 9-character stride, each sensor's block
                    ' 27 characters, so j = 1 reads offset 10 + i * 27 and j = 2 reads offset
                    ' 19 + i * 27. The "&H" prefix is added so the text is converted as hexadecimal.
                    tmp = sRcvData.Substring(10 + i * 27 + (j - 1) * 9, 8).Trim
                    m_ZeroCalibration.Read.SensorValue(i * 3 + (j - 1)) = CSngComma("&H" & tmp)
                Next
                ' The third field of each block sits at offset 28 + i * 27. For slot 1 the three
                ' fields are read at 37, 46 and 55 and land in entries 3, 4 and 5.
                j = 3
                tmp = sRcvData.Substring(10 + i * 27 + (j - 1) * 9, 8).Trim
                ' A leading plus sign is removed before conversion; a minus sign or unsigned text
                ' is passed as is. A field of only spaces trims to empty, so Substring(0, 1)
                ' throws and the method returns INTERNALERROR.
                If tmp.Substring(0, 1) = "+" Then tmp = tmp.Substring(1)
                m_ZeroCalibration.Read.SensorValue(i * 3 + (j - 1)) = CSngComma(tmp)
            Next

            ZeroCalibrationRead = eError.NONE

        Catch ex As Exception
            ZeroCalibrationRead = eError.INTERNALERROR
        End Try
    End Function

    '------------------------------------------------
    'Purpose : Zero Calibration Write
    'Inputs  : 
    'Outputs :            
    'Notes   : AppliedZero  : Default Value
    '                   O2:20.9 
    'Return  : 0 
    '                    If <>0  then error code
    'Modify  : 07/02/06 ******* ADD *************
    '          08/08/06
    '------------------------------------------------
    Public Overrides Function ZeroCalibrationWrite() As Integer
        ' Sends "SZ" with status "W" and an empty payload. Only when the exchange succeeds are the
        ' local applied-zero values reset; the response text itself is never inspected.
        Dim i As Integer
        Dim cmdStr As String
        Dim sSndData As String
        Dim sRcvData As String
        Dim rtn As Integer
        Dim status As String
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdStr = "SZ"
            status = "W"
            sSndData = ""
            sRcvData = ""

            rtn = MakeCmdStrAndSendCmdStr(cmdStr, status, sSndData, EOT, sRcvData, 10, "02")
            If rtn <> eError.NONE Then
                ZeroCalibrationWrite = rtn
                Exit Function
            End If

            ' The loop bound is SensorCount, not the SensorCmdCount used by the read and check.
            ' Entry 1 is overridden with 20.9 afterwards, so m_SDMCal needs at least two entries.
            ' Otherwise that assignment throws after the loop has already zeroed the rest, and
            ' INTERNALERROR is returned.
            For i = 0 To SensorCount - 1
                m_SDMCal(i).AppliedZero = 0
            Next
            m_SDMCal(1).AppliedZero = 20.9
            ZeroCalibrationWrite = eError.NONE

        Catch ex As Exception
            ZeroCalibrationWrite = eError.INTERNALERROR
        End Try
    End Function

    '------------------------------------------------
    'Purpose : Zero Calibration Check
    'Inputs  : 
    'Outputs :            
    'Notes   : 
    'Return  : 0 
    '                    If <>0  then error code
    '           CheckResult : Check result [ ]
    '                   0 : Zero calibration OK.
    '                   1 : Zero calibration NG.
    'Modify  : 07/02/06 ****** ADD **************
    '------------------------------------------------
    Public Overrides Function ZeroCalibrationCheck() As Integer
        ' Runs one "SZ" check exchange. The response holds one status character per sensor command
        ' slot, starting at offset 10.
        Dim i As Integer
        Dim cmdStr As String
        Dim sSndData As String
        Dim sRcvData As String
        Dim rtn As Integer
        Dim status As String
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdStr = "SZ"
            status = "C"
            sSndData = ""
            sRcvData = ""

            rtn = MakeCmdStrAndSendCmdStr(cmdStr, status, sSndData, EOT, sRcvData, 10, "02")
            If rtn <> eError.NONE Then
                ZeroCalibrationCheck = rtn
                Exit Function
            End If
            'Check result
            For i = 1 To SensorCmdCount
                ' A "1" from the device is stored as 0 and a "0" as 1, following the header's 0 =
                ' OK, 1 = NG convention. Any other character leaves that slot's previous value.
                ' Example: a payload starting "10" gives slot 0 the value 0 and slot 1 the value
                ' 1.
                If sRcvData.Substring(10 + (i - 1), 1) = "1" Then
                    m_ZeroCalibration.Write.SensorIsOK(i - 1) = 0
                ElseIf sRcvData.Substring(10 + (i - 1), 1) = "0" Then
                    m_ZeroCalibration.Write.SensorIsOK(i - 1) = 1
                End If
            Next

            ZeroCalibrationCheck = eError.NONE

        Catch ex As Exception
            ZeroCalibrationCheck = eError.INTERNALERROR
        End Try
    End Function

    '------------------------------------------------
    'Purpose : Gas Calibration Write
    'Inputs  :  isExec
    'Outputs : 
    'Notes   : 
    'Return  : 0     
    '          If <>0  then error code
    'Modify  : 
    '              The Older version is an useless process For 
    '              SDM. Added this procedure.
    '------------------------------------------------
    Public Overrides Function GasCalibrationWrite(ByVal isExec As Boolean()) As Integer
    End Function

    '------------------------------------------------
    'Purpose : Gas Calibration Write
    'Inputs  : sensorValue  : Sensor value [ ]
    'Outputs :             
    'Notes   : 
    'Return  : 0
    '          If <>0  then error code
    'Modify  : 07/02/06 ******* ADD *************
    '          08/22/06        
    '          09/31/06       Bug FIX  
    '------------------------------------------------
    Public Overrides Function GasCalibrationWrite2(ByVal sensorValue As Single()) As Integer
        ' Builds a payload of the cradle's serial number, padded to 20 characters, followed by one
        ' comma-separated 8-character field per sensor command slot, then sends it with "S2"/"W".
        ' The local mail flag and applied value are recorded while the payload is built, before
        ' the send, so they stay set even if the exchange then fails.
        Dim i As Integer
        Dim rtn As Integer
        Dim cmdStr As String
        Dim sSndData As String
        Dim sRcvData As String
        Dim status As String
        Dim tmp As String
        Dim tmp1 As String
        Dim tmp2 As String
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdStr = "S2"
            status = "W"
            ' PadRight(20) pads a shorter serial with spaces but leaves a longer one unchanged. A
            ' null Cradle.SerialNumber.Read throws here and yields INTERNALERROR.
            sSndData = Cradle.SerialNumber.Read.PadRight(20)

            tmp = ""
            tmp1 = ""
            ' tmp1 is empty on the first pass and "," afterwards, so the fields are joined without
            ' a leading comma. After the loop the same variable separates the serial from the
            ' fields. With two slots the payload is serial(20) & "," & field0 & "," & field1. With
            ' zero slots tmp1 stays empty and only the padded serial is sent.
            For i = 0 To SensorCmdCount - 1
                ' A value of -1 marks a slot to skip: eight asterisks are sent in its place, and
                ' neither the mail flag nor the applied value is touched for that slot.
                If sensorValue(i) = -1 Then
                    tmp = tmp & tmp1 & "*".PadRight(8, "*"c)
                Else
                    ' The reading and the slot's point from m_Point.Read are formatted to a width
                    ' of 8. sensorValue must have at least SensorCmdCount entries, or the index
                    ' throws and INTERNALERROR is returned before anything is sent.
                    tmp2 = g_ClsOther.GasValueAtFormatSendPoint(True, sensorValue(i), m_Point.Read.Point(i), 8)
                    tmp = tmp & tmp1 & tmp2
                    ' When the formatter returns exactly "*****", that text is still sent but the
                    ' slot's records are left as they were. Any other result sets Yes, which
                    ' GasCalibrationCheck later needs before it will set PassFail to 0.
                    If tmp2 = "*****" Then
                        'Not OK for sensor.
                    Else
                        'Gas cal result
                        m_SDMMailCal(i).Yes = True
                        'Sensor Value
                        m_SDMCal(i).Applied = sensorValue(i)
                    End If
                End If
                tmp1 = ","
            Next
            sSndData = sSndData & tmp1 & tmp

            sRcvData = ""
            rtn = MakeCmdStrAndSendCmdStr(cmdStr, status, sSndData, EOT, sRcvData, 10, "02")
            If rtn <> eError.NONE Then
                GasCalibrationWrite2 = rtn
                Exit Function
            End If

            GasCalibrationWrite2 = eError.NONE

        Catch ex As Exception
            GasCalibrationWrite2 = eError.INTERNALERROR
        End Try
    End Function

    '------------------------------------------------
    'Purpose : Gas Calibration Check
    'Inputs  : 
    'Outputs :             
    'Notes   : CheckResult : Check result [ ]
    '          0 : Gas calibration OK.
    '          1 : Gas calibration NG.
    'Return  : 0 
    '          If <>0  then error code
    'Modify  : 07/02/06 ******* ADD *************
    '------------------------------------------------
    Public Overrides Function GasCalibrationCheck() As Integer
        ' Runs one "S2" check exchange and reads one status character per slot at offset 10. Each
        ' result updates both m_GasCalibration.Write.SensorIsOK and the slot's PassFail in
        ' m_SDMMailCal.
        Dim i As Integer
        Dim rtn As Integer
        Dim cmdStr As String
        Dim sSndData As String
        Dim sRcvData As String
        Dim status As String
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdStr = "S2"
            status = "C"
            sSndData = ""
            sRcvData = ""

            rtn = MakeCmdStrAndSendCmdStr(cmdStr, status, sSndData, EOT, sRcvData, 10, "02")
            If rtn <> eError.NONE Then
                GasCalibrationCheck = rtn
                Exit Function
            End If

            'Check result
            For i = 1 To SensorCmdCount
                ' A "1" sets SensorIsOK to 0 and PassFail to 1, whether or not the slot was
                ' written earlier.
                If sRcvData.Substring(10 + (i - 1), 1) = "1" Then
                    m_GasCalibration.Write.SensorIsOK(i - 1) = 0
                    m_SDMMailCal(i - 1).PassFail = 1
                ElseIf sRcvData.Substring(10 + (i - 1), 1) = "0" Then
                    m_GasCalibration.Write.SensorIsOK(i - 1) = 1
                    If m_SDMMailCal(i - 1).Yes Then m_SDMMailCal(i - 1).PassFail = 0
                End If
            Next
            GasCalibrationCheck = eError.NONE

        Catch ex As Exception
            GasCalibrationCheck = eError.INTERNALERROR
        End Try
    End Function

    '------------------------------------------------
    'Purpose : Gas Calibration Read
    'Inputs  : 
    'Outputs : 
    'Notes   : 
    'Return  : 0
    '          If <>0  then error code
    'Modify  : 07/02/06 ******* ADD *************
    '------------------------------------------------
    Public Overrides Function GasCalibrationRead() As Integer
        ' Runs one "S2" read exchange. Its payload interleaves two 20-character serials with four
        ' 8-character values, each field followed by a one-character gap.
        Dim rtn As Integer
        Dim cmdStr As String
        Dim sSndData As String
        Dim sRcvData As String
        Dim status As String
        Dim tmp As String
        Try
            m_CommTimeOut = g_Setting.TimeOutA
            cmdStr = "S2"
            status = "R"
            sSndData = ""
            sRcvData = ""

            rtn = MakeCmdStrAndSendCmdStr(cmdStr, status, sSndData, EOT, sRcvData, 10, "02")
            If rtn <> eError.NONE Then
                GasCalibrationRead = rtn
                Exit Function
            End If

            '******** 07/02/06 Immediate Fix cause of the SDM cmd response out of spec.
            m_GasCalibration.SDMsno(0) = sRcvData.Substring(10, 20).Trim
            ' From here on, offsets are relative to the payload. The first serial spans 0–19 and
            ' the values sit at 21 and 30. The second serial spans 39–58, and the last values sit
            ' at 60 and 69. Example: the value at 30 ends at 37, the gap is at 38, and the second
            ' serial starts at 39.
            sRcvData = sRcvData.Substring(10)

            tmp = sRcvData.Substring(21, 8).Trim
            m_GasCalibration.Read.SensorValue(0) = CSngComma("&H" & tmp)

            tmp = sRcvData.Substring(30, 8).Trim
            m_GasCalibration.Read.SensorValue(1) = CSngComma("&H" & tmp)
            m_GasCalibration.SDMsno(1) = sRcvData.Substring(39, 20).Trim

            tmp = sRcvData.Substring(60, 8).Trim
            m_GasCalibration.Read.SensorValue(2) = CSngComma("&H" & tmp)

            tmp = sRcvData.Substring(69, 8).Trim
            m_GasCalibration.Read.SensorValue(3) = CSngComma("&H" & tmp)
            ' The field at 69 is converted twice: once as hexadecimal into entry 3, then, after
            ' removing any leading plus, as plain text into entry 8.
            If tmp.Substring(0, 1) = "+" Then tmp = tmp.Substring(1)
            m_GasCalibration.Read.SensorValue(8) = CSngComma(tmp)

            GasCalibrationRead = eError.NONE

        Catch ex As Exception
            ' Only this catch and the two StationIDRead catches log the message and stack trace
            ' before returning INTERNALERROR; the other methods return the code without logging.
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            GasCalibrationRead = eError.INTERNALERROR
        End Try
    End Function


    '################################################################
    ' Parts and Replacement Functions
    '################################################################

    ' Single Read Parts Date
    Public ReadOnly Property PartsDate(ByVal Index As Integer) As String
        Get
            ' An Index outside m_PartsDate throws to the caller. Entries are Nothing until
            ' PartsDateRead or PartsDateWrite succeeds.
            PartsDate = m_PartsDate(Index)
        End Get
    End Property

    '*******************************************************************************
    '   This Command reads the manufacturing, e.g., cell replacement and
    ' firmware upgrades. The data consists of 3 parts, Sensor 1 date,
    ' Sensor 2 date, and Temp Sensor date.
    '   The format is "YYMMDD".
    '=============================================================
    '  History
    ' 6/22/06 Created for SDM V1.0
    '=============================================================
    '*******************************************************************************
    Public Function PartsDateRead() As Integer
        ' Clears all three cached dates before sending, so after any failure they stay Nothing
        ' instead of holding values from an earlier read. It then runs one "W9" read exchange.
        Dim cmdStr As String
        Dim sSndData As String
        Dim sRcvData As String
        Dim rtn As Integer
        Dim status As String
        Dim i As Integer

        Try

            For i = 0 To 2
                m_PartsDate(i) = Nothing
            Next i

            m_CommTimeOut = g_Setting.TimeOutA

            cmdStr = "W9"
            status = "R"
            sSndData = ""
            sRcvData = ""
            rtn = MakeCmdStrAndSendCmdStr(cmdStr, status, sSndData, EOT, sRcvData, 10, "02")
            If rtn <> eError.NONE Then
                PartsDateRead = rtn
                Exit Function
            End If

            ' Each date is 6 characters on a 7-character stride (date plus separator), so the
            ' three are read at offsets 10, 17 and 24.
            For i = 0 To 2
                m_PartsDate(i) = sRcvData.Substring(10 + i * 7, 6)
            Next i

            PartsDateRead = eError.NONE

        Catch ex As Exception
            PartsDateRead = eError.INTERNALERROR
        End Try

    End Function

    '*******************************************************************************
    '   This Command writes the manufacturing, e.g., cell replacement and
    ' firmware upgrades. The data consists of 3 parts, Sensor 1 date,
    ' Sensor 2 date, and Temp Sensor date.
    '   The format is "YYMMDD".
    '=============================================================
    '  History
    ' 6/22/06 Created for SDM V1.0
    '=============================================================
    '*******************************************************************************
    Public Function PartsDateWrite(ByVal dat As String()) As Integer
        ' Joins dat(0) to dat(2) with commas and sends the result with "W9"/"W". The send repeats
        ' until the device echoes the same text at offset 10. dat needs at least three entries;
        ' fewer makes dat(i) throw, and INTERNALERROR is returned before anything is sent.
        Dim cmdStr As String
        Dim sSndData As String
        Dim sRcvData As String
        Dim rtn As Integer
        Dim status As String
        Dim Retry As Integer
        Dim tmp1 As String
        Dim i As Integer


        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdStr = "W9"
            status = "W"
            sSndData = ""
            sRcvData = ""
            Retry = 1
            tmp1 = ""
            For i = 0 To 2
                sSndData = sSndData & tmp1 & dat(i)
                tmp1 = ","
            Next i

            ' Retry starts at 1 and is tested before it is incremented, so there are at most
            ' MaxRetry + 1 sends. With MaxRetry = 2 the sends happen at Retry 1, 2 and 3, and a
            ' third mismatch returns VERIFY_ERROR. A send error ends the loop at once with that
            ' error.
            Do
                rtn = MakeCmdStrAndSendCmdStr(cmdStr, status, sSndData, EOT, sRcvData, 10, "02")
                If rtn <> eError.NONE Then
                    PartsDateWrite = rtn
                    Exit Function
                End If
                ' The whole sent payload is compared. A response shorter than 10 plus the payload
                ' length makes Substring throw, so INTERNALERROR is returned instead of another
                ' retry.
                If sSndData = sRcvData.Substring(10, sSndData.Length) Then Exit Do
                If Retry > g_Setting.MaxRetry Then
                    PartsDateWrite = eError.VERIFY_ERROR
                    Exit Function
                End If
                Retry = Retry + 1
            Loop

            ' The cache is refilled from the verified echo using PartsDateRead's 7-character
            ' stride, which lines up when each input is 6 characters. Three such inputs make a
            ' 20-character payload.
            For i = 0 To 2
                m_PartsDate(i) = sRcvData.Substring(10 + i * 7, 6)
            Next i

            PartsDateWrite = eError.NONE

        Catch ex As Exception
            PartsDateWrite = eError.INTERNALERROR
        End Try

    End Function

    '#################################################################################
    ' Device Dependent Functions
    '#################################################################################

    '-------------------------------------------------------------------
    'Purpose : Serial Number Read
    'Inputs  :
    'Outputs : 
    'Notes   : SerialNumberRead : Serial number 
    'Return  : 0
    '           If <>0  then error code
    'Modify  : 07/02/06 ******* ADD *************
    '-------------------------------------------------------------------
    Public Overrides Function SerialNumberRead() As Integer
        ' Runs one "IN" read exchange and caches the 20-character field at offset 10 in
        ' m_SerialNumber.Read.
        Dim cmdStr As String
        Dim sSndData As String
        Dim sRcvData As String
        Dim rtn As Integer
        Dim status As String
        Try
            ' The cache is cleared first, so a failed exchange leaves Nothing rather than an older
            ' serial.
            m_SerialNumber.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA

            cmdStr = "IN"
            status = "R"
            sSndData = ""
            sRcvData = ""

            rtn = MakeCmdStrAndSendCmdStr(cmdStr, status, sSndData, EOT, sRcvData, 10, "02")
            If rtn <> eError.NONE Then
                SerialNumberRead = rtn
                Exit Function
            End If
            ' A field of only spaces is stored as 20 dashes. Any other field is stored untrimmed,
            ' trailing padding included.
            If sRcvData.Substring(10, 20).Trim = "" Then
                m_SerialNumber.Read = "--------------------"
            Else
                m_SerialNumber.Read = sRcvData.Substring(10, 20)
            End If

            SerialNumberRead = eError.NONE

        Catch ex As Exception
            SerialNumberRead = eError.INTERNALERROR
        End Try
    End Function

    ''' <summary>
    ''' Pads sno to 20 characters, sends it with "IN"/"W", and verifies the echo with the same retry
    ''' count as PartsDateWrite (at most MaxRetry + 1 sends). PadRight leaves a longer sno
    ''' unchanged, so the full text is sent and compared, while only the first 20 echoed characters
    ''' are cached. A null sno throws at PadRight and yields INTERNALERROR.
    ''' </summary>
    Public Overrides Function SerialNumberWrite(ByVal sno As String) As Integer
        Dim cmdStr As String
        Dim sSndData As String
        Dim sRcvData As String
        Dim rtn As Integer
        Dim status As String
        Dim Retry As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdStr = "IN"
            status = "W"
            sSndData = sno.PadRight(20)
            sRcvData = ""
            Retry = 1
            Do
                rtn = MakeCmdStrAndSendCmdStr(cmdStr, status, sSndData, EOT, sRcvData, 10, "02")
                If rtn <> eError.NONE Then
                    SerialNumberWrite = rtn
                    Exit Function
                End If
                If sSndData = sRcvData.Substring(10, sSndData.Length) Then Exit Do
                If Retry > g_Setting.MaxRetry Then
                    SerialNumberWrite = eError.VERIFY_ERROR
                    Exit Function
                End If
                Retry = Retry + 1
            Loop

            ' The cache is refreshed from the verified echo, so no separate SerialNumberRead is
            ' needed after a successful write.
            m_SerialNumber.Read = sRcvData.Substring(10, 20)

            SerialNumberWrite = eError.NONE

        Catch ex As Exception
            SerialNumberWrite = eError.INTERNALERROR
        End Try
    End Function

    '-------------------------------------------------------------------
    'Purpose : Manufacture Number Read
    'Inputs  :
    'Outputs : 
    'Notes   : ManufactureNumberRead : Manufacture number
    'Return  : 0
    '           If <>0  then error code
    'Modify  : 07/02/06 ******* ADD *************
    '          08/22/06        Fix the Devicenumber -> ManufactureNumber 
    '-------------------------------------------------------------------
    Public Overrides Function ManufactureNumberRead() As Integer
        ' Same shape as SerialNumberRead with command "HN", except that a blank field is stored as
        ' 20 spaces with no dash substitution.
        Dim cmdStr As String
        Dim sSndData As String
        Dim sRcvData As String
        Dim rtn As Integer
        Dim status As String
        Try
            m_ManufactureNumber.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA

            cmdStr = "HN"
            status = "R"
            sSndData = ""
            sRcvData = ""

            rtn = MakeCmdStrAndSendCmdStr(cmdStr, status, sSndData, EOT, sRcvData, 10, "02")
            If rtn <> eError.NONE Then
                ManufactureNumberRead = rtn
                Exit Function
            End If

            m_ManufactureNumber.Read = sRcvData.Substring(10, 20)

            ManufactureNumberRead = eError.NONE

        Catch ex As Exception
            ManufactureNumberRead = eError.INTERNALERROR
        End Try
    End Function

    '-------------------------------------------------------------------
    'Purpose : Manufacture Number Write
    'Inputs  :  sno : Manufacture number
    'Outputs : 
    'Notes   : 
    'Return  : 0
    '           If <>0  then error code
    'Modify  : 07/02/06 ******* ADD *************
    '          08/22/06         Fix the Devicenumber -> ManufactureNumber 
    '-------------------------------------------------------------------
    Public Overrides Function ManufactureNumberWrite(ByVal sno As String) As Integer
        ' Uses the same padding to 20, echo check and retry count as SerialNumberWrite under
        ' command "HN", then caches the 20-character echo in m_ManufactureNumber.Read.
        Dim cmdStr As String
        Dim sSndData As String
        Dim sRcvData As String
        Dim rtn As Integer
        Dim status As String
        Dim Retry As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdStr = "HN"
            status = "W"
            sSndData = sno.PadRight(20)
            sRcvData = ""

            Retry = 1
            Do
                rtn = MakeCmdStrAndSendCmdStr(cmdStr, status, sSndData, EOT, sRcvData, 10, "02")
                If rtn <> eError.NONE Then
                    ManufactureNumberWrite = rtn
                    Exit Function
                End If
                If sSndData = sRcvData.Substring(10, sSndData.Length) Then Exit Do
                If Retry > g_Setting.MaxRetry Then
                    ManufactureNumberWrite = eError.VERIFY_ERROR
                    Exit Function
                End If
                Retry = Retry + 1
            Loop

            m_ManufactureNumber.Read = sRcvData.Substring(10, 20)

            ManufactureNumberWrite = eError.NONE

        Catch ex As Exception
            ManufactureNumberWrite = eError.INTERNALERROR
        End Try
    End Function

    ''' <summary>
    ''' Reads a 128-slot table with one "XZ" read exchange per slot. Each slot number is sent as two
    ''' uppercase hex digits, so slot 10 is "0A" and slot 127 is "7F".
    ''' </summary>
    Public Overrides Function UserIDRead() As Integer
        Dim i As Integer
        Dim cmdStr As String
        Dim sSndData As String
        Dim sRcvData As String
        Dim rtn As Integer
        Dim status As String
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdStr = "XZ"
            status = "R"
            sSndData = ""
            sRcvData = ""
            ' The loop stops at the first failed exchange and returns its code. Slots read before
            ' the failure keep their new names; later slots keep whatever they held.
            For i = 0 To 127
                sSndData = Hex(i).PadLeft(2, "0"c)
                rtn = MakeCmdStrAndSendCmdStr(cmdStr, status, sSndData, EOT, sRcvData, 10, "02")
                If rtn <> eError.NONE Then
                    UserIDRead = rtn
                    Exit Function
                End If
                ' As in the write echo, the slot number occupies 10–11 and a separator sits at 12.
                ' The name is the 16 characters at 13–28, stored untrimmed.
                m_UserID.Read.List(i) = sRcvData.Substring(13, 16)
            Next
            UserIDRead = eError.NONE

        Catch ex As Exception
            UserIDRead = eError.INTERNALERROR
        End Try
    End Function

    ''' <summary>
    ''' Sends "**" where a slot number would go and caches the 16-character answer at offset 13 in
    ''' m_User, leaving the 128-slot list untouched.
    ''' </summary>
    Public Overloads Function UserIDRead(ByVal current As Boolean) As Integer
        Dim cmdStr As String
        Dim sSndData As String
        Dim sRcvData As String
        Dim rtn As Integer
        Dim status As String
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdStr = "XZ"
            status = "R"
            sSndData = "**"
            sRcvData = ""

            rtn = MakeCmdStrAndSendCmdStr(cmdStr, status, sSndData, EOT, sRcvData, 10, "02")
            If rtn <> eError.NONE Then
                UserIDRead = rtn
                Exit Function
            End If
            m_User = sRcvData.Substring(13, 16)

            UserIDRead = eError.NONE

        Catch ex As Exception
            UserIDRead = eError.INTERNALERROR
        End Try
    End Function

    ''' <summary>
    ''' Writes lst.Length slots starting at slot 0, each as two hex digits, a comma and the name
    ''' padded to 16. Slot 11 with "ABC" sends "0B,ABC" followed by 13 spaces, 19 characters in all.
    ''' Each slot is verified and retried like PartsDateWrite before the next is sent, and a verify
    ''' failure stops the remaining slots.
    ''' </summary>
    Public Overrides Function UserIDWrite(ByVal lst As String()) As Integer
        Dim i As Integer
        Dim cmdStr As String
        Dim sSndData As String
        Dim sRcvData As String
        Dim rtn As Integer
        Dim status As String
        Dim Retry As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdStr = "XZ"
            status = "W"
            sRcvData = ""
            ' An empty lst sends nothing and returns NONE. A null list or a null entry throws at
            ' Length or PadRight and yields INTERNALERROR, with earlier slots already written.
            For i = 0 To lst.Length - 1
                sSndData = Hex(i).PadLeft(2, "0"c) & "," & lst(i).PadRight(16)
                Retry = 1
                Do
                    rtn = MakeCmdStrAndSendCmdStr(cmdStr, status, sSndData, EOT, sRcvData, 10, "02")
                    If rtn <> eError.NONE Then
                        UserIDWrite = rtn
                        Exit Function
                    End If
                    If sSndData = sRcvData.Substring(10, sSndData.Length) Then Exit Do
                    If Retry > g_Setting.MaxRetry Then
                        UserIDWrite = eError.VERIFY_ERROR
                        Exit Function
                    End If
                    Retry = Retry + 1
                Loop
                ' The cache is filled from the verified echo. A name longer than 16 characters is
                ' sent and compared whole, but only its first 16 characters are cached.
                m_UserID.Read.List(i) = sRcvData.Substring(13, 16)
            Next
            UserIDWrite = eError.NONE

        Catch ex As Exception
            UserIDWrite = eError.INTERNALERROR
        End Try
    End Function

    ''' <summary>
    ''' Writes the "**" entry as "**," plus the name padded to 16 spaces. It sends once, with none
    ''' of the list overload's echo comparison or retries, and caches the echoed name in m_User.
    ''' </summary>
    Public Overloads Function UserIDWrite(ByVal user As String) As Integer
        Dim cmdStr As String
        Dim sSndData As String
        Dim sRcvData As String
        Dim rtn As Integer
        Dim status As String
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdStr = "XZ"
            status = "W"
            sSndData = "**" & "," & user.PadRight(16, " "c)
            sRcvData = ""

            rtn = MakeCmdStrAndSendCmdStr(cmdStr, status, sSndData, EOT, sRcvData, 10, "02")
            If rtn <> eError.NONE Then
                UserIDWrite = rtn
                Exit Function
            End If
            m_User = sRcvData.Substring(13, 16)

            UserIDWrite = eError.NONE

        Catch ex As Exception
            UserIDWrite = eError.INTERNALERROR
        End Try
    End Function

    ''' <summary>
    ''' Mirrors UserIDRead under command "XS", filling m_StationID.Read.List for slots 00 to 7F.
    ''' sRcvData is cleared before each exchange.
    ''' </summary>
    Public Overrides Function StationIDRead() As Integer
        Dim cmdStr As String
        Dim sSndData As String
        Dim sRcvData As String
        Dim rtn As Integer
        Dim status As String
        Dim i As Integer
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdStr = "XS"
            status = "R"
            sSndData = ""
            sRcvData = ""

            For i = 0 To 127
                sSndData = Hex(i).PadLeft(2, "0"c)
                sRcvData = ""
                rtn = MakeCmdStrAndSendCmdStr(cmdStr, status, sSndData, EOT, sRcvData, 10, "02")
                If rtn <> eError.NONE Then
                    StationIDRead = rtn
                    Exit Function
                End If
                ' Uses the same layout as the user table: a 16-character name at 13–28, stored
                ' untrimmed.
                m_StationID.Read.List(i) = sRcvData.Substring(13, 16)
            Next
            StationIDRead = eError.NONE

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            StationIDRead = eError.INTERNALERROR
        End Try
    End Function

    ''' <summary>
    ''' Sends the "**" query under "XS" and caches the 16-character answer in m_Station. An
    ''' exception is logged before INTERNALERROR is returned.
    ''' </summary>
    Public Overloads Function StationIDRead(ByVal current As Boolean) As Integer
        Dim cmdStr As String
        Dim sSndData As String
        Dim sRcvData As String
        Dim rtn As Integer
        Dim status As String
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdStr = "XS"
            status = "R"
            sSndData = "**"
            sRcvData = ""

            rtn = MakeCmdStrAndSendCmdStr(cmdStr, status, sSndData, EOT, sRcvData, 10, "02")
            If rtn <> eError.NONE Then
                StationIDRead = rtn
                Exit Function
            End If
            m_Station = sRcvData.Substring(13, 16)

            StationIDRead = eError.NONE

        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            StationIDRead = eError.INTERNALERROR
        End Try
    End Function

    ''' <summary>
    ''' Mirrors the list overload of UserIDWrite under "XS": each slot is sent as hex index, comma
    ''' and padded name, verified with up to MaxRetry + 1 sends, then cached from the echo.
    ''' </summary>
    Public Overrides Function StationIDWrite(ByVal lst As String()) As Integer
        Dim i As Integer
        Dim cmdStr As String
        Dim sSndData As String
        Dim sRcvData As String
        Dim rtn As Integer
        Dim status As String
        Dim Retry As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdStr = "XS"
            status = "W"
            sRcvData = ""

            For i = 0 To lst.Length - 1
                sSndData = Hex(i).PadLeft(2, "0"c) & "," & lst(i).PadRight(16)
                Retry = 1
                Do
                    rtn = MakeCmdStrAndSendCmdStr(cmdStr, status, sSndData, EOT, sRcvData, 10, "02")
                    If rtn <> eError.NONE Then
                        StationIDWrite = rtn
                        Exit Function
                    End If
                    If sSndData = sRcvData.Substring(10, sSndData.Length) Then Exit Do
                    If Retry > g_Setting.MaxRetry Then
                        StationIDWrite = eError.VERIFY_ERROR
                        Exit Function
                    End If
                    Retry = Retry + 1
                Loop
                m_StationID.Read.List(i) = sRcvData.Substring(13, 16)
            Next
            StationIDWrite = eError.NONE

        Catch ex As Exception
            StationIDWrite = eError.INTERNALERROR
        End Try
    End Function

    ''' <summary>
    ''' Writes the "**" station entry once without an echo check and caches the 16 characters at
    ''' offset 13 in m_Station.
    ''' </summary>
    Public Overloads Function StationIDWrite(ByVal Station As String) As Integer
        Dim cmdStr As String
        Dim sSndData As String
        Dim sRcvData As String
        Dim rtn As Integer
        Dim status As String
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdStr = "XS"
            status = "W"
            sSndData = "**" & "," & Station.PadRight(16, " "c)
            sRcvData = ""

            rtn = MakeCmdStrAndSendCmdStr(cmdStr, status, sSndData, EOT, sRcvData, 10, "02")
            If rtn <> eError.NONE Then
                StationIDWrite = rtn
                Exit Function
            End If
            m_Station = sRcvData.Substring(13, 16)

            StationIDWrite = eError.NONE

        Catch ex As Exception
            StationIDWrite = eError.INTERNALERROR
        End Try
    End Function

    '-------------------------------------------------------------------
    'Purpose : SPE Number Read
    'Inputs  :
    'Outputs : 
    'Notes   : SPENoRead : SPE number
    'Return  : 0
    '           If <>0  then error code
    'Modify  : 07/02/06 ****** ADD **************
    '------------------------------------------------
    Public ReadOnly Property SPENo() As BaseCommunication.StructureCommandResponse9
        Get
            ' Returns the structure whose Read member holds the value last cached by SPENoRead or
            ' SPENoWrite.
            Return m_SPENo
        End Get
    End Property
    ''' <summary>
    ''' Runs one "BS" read exchange and takes the 10-character field at offset 10. It is trimmed
    ''' before caching, unlike the serial and manufacture numbers.
    ''' </summary>
    Public Function SPENoRead() As Integer
        Dim cmdStr As String
        Dim sSndData As String
        Dim sRcvData As String
        Dim rtn As Integer
        Dim status As String
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdStr = "BS"
            status = "R"
            sSndData = ""
            sRcvData = ""

            rtn = MakeCmdStrAndSendCmdStr(cmdStr, status, sSndData, EOT, sRcvData, 10, "02")
            If rtn <> eError.NONE Then
                SPENoRead = rtn
                Exit Function
            End If

            m_SPENo.Read = sRcvData.Substring(10, 10).Trim
            SPENoRead = eError.NONE

        Catch ex As Exception
            SPENoRead = eError.INTERNALERROR
        End Try
    End Function

    '-------------------------------------------------------------------
    'Purpose : spe Number Write
    'Inputs  :  speno : spe number
    'Outputs : 
    'Notes   : 
    'Return  : 0
    '           If <>0  then error code
    'Modify  : 07/02/06 ****** ADD **************
    '-------------------------------------------------------------------
    Public Function SPENoWrite(ByVal speno As String) As Integer
        ' Pads speno to 10 characters and sends it once with no echo comparison. The cached value
        ' comes from the response field, trimmed.
        Dim cmdStr As String
        Dim sSndData As String
        Dim sRcvData As String
        Dim rtn As Integer
        Dim status As String
        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdStr = "BS"
            status = "W"
            sSndData = speno.PadRight(10, " "c)
            sRcvData = ""

            rtn = MakeCmdStrAndSendCmdStr(cmdStr, status, sSndData, EOT, sRcvData, 10, "02")
            If rtn <> eError.NONE Then
                SPENoWrite = rtn
                Exit Function
            End If

            m_SPENo.Read = sRcvData.Substring(10, 10).Trim
            SPENoWrite = eError.NONE

        Catch ex As Exception
            SPENoWrite = eError.INTERNALERROR
        End Try
    End Function

    ''' <summary>
    ''' Runs one "UJ" read exchange. The value is the single character at offset 10, and the cache
    ''' is reset first so a failed exchange leaves the reset value.
    ''' </summary>
    Public Overrides Function DestinationRead() As Integer
        Dim cmdStr As String
        Dim sSndData As String
        Dim sRcvData As String
        Dim rtn As Integer
        Dim status As String
        Try
            m_Destination.Read = Nothing
            m_CommTimeOut = g_Setting.TimeOutA

            cmdStr = "UJ"
            status = "R"
            sSndData = ""
            sRcvData = ""
            rtn = MakeCmdStrAndSendCmdStr(cmdStr, status, sSndData, EOT, sRcvData, 10, "02")
            If rtn <> eError.NONE Then
                DestinationRead = rtn
                Exit Function
            End If
            ' Only a character that IsNumericComma accepts is converted with CInt. Anything else
            ' leaves the reset value from the start of the method. For example, "3" is cached as
            ' 3.
            If IsNumericComma(sRcvData.Substring(10, 1)) Then m_Destination.Read = CInt(sRcvData.Substring(10, 1))
            DestinationRead = eError.NONE

        Catch ex As Exception
            DestinationRead = eError.INTERNALERROR
        End Try
    End Function

    ''' <summary>
    ''' Sends the number as text, verifies the echo with the same retry count as the other writes
    ''' (at most MaxRetry + 1 sends), then caches a value taken from the echo.
    ''' </summary>
    Public Overrides Function DestinationWrite(ByVal language As Integer) As Integer
        Dim cmdStr As String
        Dim sSndData As String
        Dim sRcvData As String
        Dim rtn As Integer
        Dim status As String
        Dim Retry As Integer

        Try
            m_CommTimeOut = g_Setting.TimeOutA

            cmdStr = "UJ"
            status = "W"
            sSndData = CStr(language)
            sRcvData = ""

            Retry = 1
            Do
                rtn = MakeCmdStrAndSendCmdStr(cmdStr, status, sSndData, EOT, sRcvData, 10, "02")
                If rtn <> eError.NONE Then
                    DestinationWrite = rtn
                    Exit Function
                End If
                If sSndData = sRcvData.Substring(10, sSndData.Length) Then Exit Do
                If Retry > g_Setting.MaxRetry Then
                    DestinationWrite = eError.VERIFY_ERROR
                    Exit Function
                End If
                Retry = Retry + 1
            Loop

            ' Only the first echoed character is converted. Language 3 is sent as "3", echoed as
            ' "3" at offset 10, and cached as 3.
            m_Destination.Read = CInt(sRcvData.Substring(10, 1))
            DestinationWrite = eError.NONE

        Catch ex As Exception
            DestinationWrite = eError.INTERNALERROR
        End Try
    End Function

    Public ReadOnly Property Type() As Integer
        Get
            Return m_Type
        End Get
    End Property

End Class
