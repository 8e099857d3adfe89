' Imports check results from a downloaded binary log file into the SDMRESULT table, and queries
' devices over TCP with a framed text protocol. ReadLogBin walks the file record by record.
' readFlashData pulls raw bytes, logStr and logDate decode fields into the module-level buffers
' sdmHeader and sdmGas, and InsertData then writes those buffers as one row. Both buffers are
' shared, so a record must be fully decoded before InsertData is called, and sdmGas slots keep old
' values unless overwritten. PingSDM pings an address, then sends STX/ETX/EOT frames with a
' CalcSum checksum through SendCommand on port 1024 to read the device name and serial;
' SendCommandResBin waits for a fixed-length binary reply instead.
Option Strict Off
Option Explicit On 

Imports System.Net.Sockets
Imports DockingE2.General
Public Module mdlSMUSBVIEW

    ''' <summary>
    ''' TCP port that PingSDM connects to before sending its queries.
    ''' </summary>
    Private Const LANPORT As Integer = 1024

    '****  共通パラメタ   *******

    Friend g_Drive As String

    Friend g_isCancel As Boolean

    ''' <summary>
    ''' Decoded form of the 160-byte header at the start of each log record. ReadLogBin fills it,
    ''' and InsertData writes its fields in declaration order after SEQNO. JUDGE is not read from
    ''' the file; it is built from the per-sensor JUDGE strings.
    ''' </summary>
    Public Structure sdmHeaderType

        Dim YOBI1 As String
        Dim MODEL As String
        Dim SERIALNO As String
        Dim STATIONID As String
        Dim USERID As String
        Dim MODELSM As String
        Dim SERIALSM As String
        Dim TIMEDATE As Date
        Dim ITEM As Integer
        Dim JUDGE As String
        Dim SENSOR_CNT As Integer
        Dim TEMPERATURE As Integer
        Dim HUMIDITY As Integer
        Dim NEXTDATE As Date
        Dim YOBI2 As String

    End Structure

    ''' <summary>
    ''' Decoded form of one 96-byte sensor block. Each numeric threshold is stored as a 32-bit
    ''' integer followed by its own decimal-place byte and unit code. FULL pairs with POINT/UNIT,
    ''' WARNING with POINT1/UNIT1, ALARM with POINT2/UNIT2, THIRD with POINT3/UNIT3, APPLIED_ZERO
    ''' with POINT0/UNIT0 and APPLIED with POINT4/UNIT4.
    ''' </summary>
    Public Structure sdmGasType

        Dim NAME As String
        Dim ENABLE As Boolean
        Dim FULL As Single
        Dim POINT As Integer
        Dim UNIT As String
        Dim WARNING As Single
        Dim POINT1 As Integer
        Dim UNIT1 As String
        Dim ALARM As Single
        Dim POINT2 As Integer
        Dim UNIT2 As String
        Dim THIRD As Single
        Dim POINT3 As Integer
        Dim UNIT3 As String
        Dim APPLIED_ZERO As Single
        Dim POINT0 As Integer
        Dim UNIT0 As String
        Dim APPLIED As Single
        Dim POINT4 As Integer
        Dim UNIT4 As String
        Dim BEFORE_ZERO As String
        Dim AFTER_ZERO As String
        Dim ZERO_JUDGE As String
        Dim BEFORE As String
        Dim AFTER As String
        Dim JUDGE As String
        Dim TIME As Date
        Dim YOBI As String

    End Structure

    ''' <summary>
    ''' Shared between ReadLogBin, which overwrites it for every record, and InsertData, which reads
    ''' it. It holds only the record currently being imported.
    ''' </summary>
    Private sdmHeader As sdmHeaderType
    ''' <summary>
    ''' Seven slots (indexes 0 to 6), which InsertData maps to the column groups GAS1 to GAS7. Slots
    ''' are never reset as a whole, so any field not rewritten for a record keeps the previous
    ''' record's value.
    ''' </summary>
    Private sdmGas(6) As sdmGasType

    ''' <summary>
    ''' Control characters of the device protocol. PingSDM frames each command as STX, command text,
    ''' ETX, two hex checksum digits and EOT, and SendCommand treats EOT in a received chunk as the
    ''' end of a reply.
    ''' </summary>
    Friend Const STX As Char = Chr(&H2S) '開始
    Friend Const ETX As Char = Chr(&H3S) '終了
    Friend Const ETB As Char = Chr(&H17S) '連続のための伝送単位区切り記号
    Friend Const EOT As Char = Chr(&H4S) '伝送の終了
    Friend Const ACK As Char = Chr(&H6S) '肯定応答
    Friend Const NAK As Char = Chr(&H15S) '否定応答
    ''' <summary>
    ''' CR is not among the characters ReplaceEscStr rewrites, so it reaches the debug logs
    ''' unchanged.
    ''' </summary>
    Friend Const CR As Char = Chr(&HDS) '行送り記号
    Friend Const SUBS As Char = Chr(&H1AS) 'エラーコード

    ''' <summary>
    ''' Makes protocol frames readable in the debug logs by replacing each control character with a
    ''' bracketed name; for example, STX &amp; "0000R2,R," &amp; ETX becomes "[STX]0000R2,R,[ETX]".
    ''' A new string is returned, and the data sent on the wire is unaffected.
    ''' </summary>
    Friend Function ReplaceEscStr(ByVal buf As String) As String
        buf = buf.Replace(STX, "[STX]")
        buf = buf.Replace(ETX, "[ETX]")
        buf = buf.Replace(ETB, "[ETB]")
        buf = buf.Replace(EOT, "[EOT]")
        buf = buf.Replace(ACK, "[ACK]")
        buf = buf.Replace(NAK, "[NAK]")
        buf = buf.Replace(SUBS, "[SUB]")

        Return buf
    End Function

    '*****ログからのデータの取込み****
    '
    ' ダウンロードした「log.bin」からData取込み。
    '
    ' 　　　    DRV：　ドライブ
    '
    '　　戻り値：True：取込OK  /   False：取込失敗
    '
    Public Function ReadLogBin(ByVal Drv As String, ByVal FileName As String) As Boolean
        Dim bOK As Boolean = False
        Dim F As String
        Dim flashData() As Byte
        Dim AddPos As Integer 'アドレス
        Dim i As Integer
        Dim J As Integer
        Dim fileNo As Integer
        Dim reccnt As Integer
        Dim length As Integer
        Dim sensorCnt As Integer
        Dim GasTop As Integer

        Dim Judge As String
        Dim jdgStr As String

        ' Drv and FileName are joined with no separator added, so Drv must already end with one.
        F = Drv & FileName
        Dim fi As IO.FileInfo
        fi = New System.IO.FileInfo(F)
        fi.Refresh()
        ' A missing file gives length 0. The loop below stops once the next record address reaches
        ' this length.
        Dim fileLength As Long = If(fi.Exists, fi.Length, 0)


        ' When Dir finds no file, the whole import is skipped and False is returned.
        If Dir(F) <> "" Then
            Try
                '先頭レコード
                AddPos = 0
                reccnt = 0
                'BINDataオープン
                fileNo = FreeFile()
                FileOpen(fileNo, F, OpenMode.Binary, OpenAccess.Read)

                'レコード単位データ取得
                While True
                    Judge = "" : jdgStr = ""
                    ' Each record starts with a 160-byte header (offsets 0 to 159).
                    length = 160
                    flashData = readFlashData(fileNo, AddPos, length)

                    ' Offsets are fixed. Text fields are read with logStr and dates with logDate
                    ' (six bytes each, at 0x78 and 0x84). Single bytes 126 and 127 give ITEM and
                    ' the number of sensor blocks.
                    sdmHeader.YOBI1 = logStr(flashData, &H0S, 16)
                    sdmHeader.MODEL = logStr(flashData, &H10S, 12)
                    sdmHeader.SERIALNO = logStr(flashData, &H1CS, 20)
                    sdmHeader.STATIONID = logStr(flashData, &H30S, 20)
                    sdmHeader.USERID = logStr(flashData, &H44S, 20)
                    sdmHeader.MODELSM = logStr(flashData, &H58S, 12)
                    sdmHeader.SERIALSM = logStr(flashData, &H64S, 20)
                    sdmHeader.TIMEDATE = logDate(flashData, &H78S)
                    sdmHeader.ITEM = flashData(126)
                    sdmHeader.JUDGE = ""
                    sdmHeader.SENSOR_CNT = flashData(127)
                    ' 16-bit little-endian values, low byte first. For bytes 0x2C and 0x01 the
                    ' result is 44 + 1 × 256 = 300. The value is stored raw, with no scaling.
                    sdmHeader.TEMPERATURE = CType(CType(flashData(&H80S), Long) + CType(flashData(129), Long) * 256, Integer)
                    sdmHeader.HUMIDITY = CType(CType(flashData(&H82S), Long) + CType(flashData(131), Long) * 256, Integer)
                    sdmHeader.NEXTDATE = logDate(flashData, &H84S)
                    sdmHeader.YOBI2 = logStr(flashData, &H8AS, 22)

                    ' Sensor blocks follow the header directly, 96 bytes each, so block i begins
                    ' at GasTop + i × 96.
                    GasTop = AddPos + length
                    length = 96
                    ' Index of the last block to read. SENSOR_CNT 3 reads blocks 0 to 2;
                    ' SENSOR_CNT 0 gives -1 and reads none. ITEM 2 always reads exactly two
                    ' blocks, whatever SENSOR_CNT says.
                    sensorCnt = sdmHeader.SENSOR_CNT - 1
                    If sdmHeader.ITEM = 2 Then sensorCnt = 1

                    For i = 0 To sensorCnt
                        AddPos = GasTop + i * length
                        flashData = readFlashData(fileNo, AddPos, length)
                        With sdmGas(i)
                            .NAME = Microsoft.VisualBasic.Trim(logStr(flashData, &H0S, 10))
                            ' Outside ITEM 2, a blank name marks an unused block. It is labelled
                            ' with asterisks and disabled, and its other fields are left as they
                            ' were.
                            If sdmHeader.ITEM <> 2 AndAlso .NAME = "" Then
                                .NAME = "*********"
                                .ENABLE = False
                            Else
                                ' A block whose stored name is itself the asterisk marker is
                                ' decoded but stays disabled.
                                .ENABLE = CType(IIf(.NAME <> "*********", True, False), Boolean)
                                .POINT = flashData(&HES)
                                ' Each threshold is a 32-bit little-endian integer scaled by its
                                ' decimal-place byte: raw 1234 with POINT 2 gives 1234 / 10^2 =
                                ' 12.34. The unit byte is turned into text by
                                ' g_ClsOther.CodeUnitStr.
                                .FULL = CSngComma(BitConverter.ToInt32(flashData, &HAS) / 10 ^ .POINT)
                                .UNIT = g_ClsOther.CodeUnitStr(flashData(&HFS))
                                .POINT1 = flashData(&H14S)
                                .WARNING = CSngComma(BitConverter.ToInt32(flashData, &H10S) / 10 ^ .POINT1)
                                .UNIT1 = g_ClsOther.CodeUnitStr(flashData(&H15S))
                                .POINT2 = flashData(&H1AS)
                                .ALARM = CSngComma(BitConverter.ToInt32(flashData, &H16S) / 10 ^ .POINT2)
                                .UNIT2 = g_ClsOther.CodeUnitStr(flashData(&H1BS))
                                .POINT3 = flashData(&H20S)
                                .THIRD = CSngComma(BitConverter.ToInt32(flashData, &H1CS) / 10 ^ .POINT3)
                                .UNIT3 = g_ClsOther.CodeUnitStr(flashData(&H21S))
                                .POINT0 = flashData(&H26S)
                                .APPLIED_ZERO = CSngComma(BitConverter.ToInt32(flashData, &H22S) / 10 ^ .POINT0)
                                .UNIT0 = g_ClsOther.CodeUnitStr(flashData(&H27S))
                                .POINT4 = flashData(&H2CS)
                                .APPLIED = CSngComma(BitConverter.ToInt32(flashData, &H28S) / 10 ^ .POINT4)
                                .UNIT4 = g_ClsOther.CodeUnitStr(flashData(&H2DS))
                                ' Reading texts are 8 characters. Plus signs are removed and the
                                ' result is trimmed, so "+  12.5 " is stored as "12.5".
                                .BEFORE_ZERO = Microsoft.VisualBasic.Trim(logStr(flashData, &H2ES, 8).Replace("+", ""))
                                .AFTER_ZERO = Microsoft.VisualBasic.Trim(logStr(flashData, &H36S, 8).Replace("+", ""))
                                .ZERO_JUDGE = logStr(flashData, &H3ES, 4)
                                .BEFORE = Microsoft.VisualBasic.Trim(logStr(flashData, &H42S, 8).Replace("+", ""))
                                .AFTER = Microsoft.VisualBasic.Trim(logStr(flashData, &H4AS, 8).Replace("+", ""))
                                .JUDGE = logStr(flashData, &H52S, 4)
                                ' Builds the header JUDGE from the distinct sensor judgements,
                                ' joined by " & ". With judgements "OK  ", "NG  ", "OK  " the
                                ' result is "OK   & NG  "; the third is skipped because InStr
                                ' already finds it. The 4-character values are not trimmed.
                                If InStr(Judge, .JUDGE) = 0 Then
                                    Judge = Judge & jdgStr & .JUDGE
                                    jdgStr = " & "
                                End If
                                .TIME = logDate(flashData, &H56S)
                                .YOBI = logStr(flashData, &H5CS, 4)
                            End If


                        End With

                    Next

                    ' Assigned after all blocks so the header row carries the combined judgement.
                    ' Blocks disabled above contribute nothing to it.
                    sdmHeader.JUDGE = Judge

                    ' Marks every slot from SENSOR_CNT up to 6 as unused, so columns for absent
                    ' sensors are written as disabled. This runs after the read loop, so for ITEM
                    ' 2 with SENSOR_CNT below 2 it overrides a slot that was just decoded.
                    For i = sdmHeader.SENSOR_CNT To UBound(sdmGas)
                        With sdmGas(i)
                            .NAME = "*********"
                            .ENABLE = False
                        End With
                    Next

                    ' bOK is overwritten for each record, so the function's result reflects only
                    ' the last one. InsertData returns False for a record already in the table,
                    ' even when earlier records were inserted.
                    bOK = InsertData()

                    'ロク番号加算
                    reccnt += 1
                    '次の先頭アドレス
                    AddPos = J + reccnt * 1344

                    ' Records are 1344 bytes apart. J keeps its default 0, so record n starts at n
                    ' × 1344 (record 2 at 2688). Reading ends when that address reaches the file
                    ' length.
                    If AddPos >= fileLength Then
                        Exit While
                    End If
                End While

                'LOG.BIN閉じる
                FileClose(fileNo)

            Catch ex As Exception
                ' Any read or decode failure ends the import, logs the message and stack trace,
                ' and closes the handle. Records inserted before the failure stay in the database.
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + Microsoft.VisualBasic.vbCrLf + ex.StackTrace)
                If fileNo <> 0 Then
                    FileClose(fileNo)
                End If

            Finally
            End Try
        End If
        Return bOK
    End Function

    ''' <summary>
    ''' Returns a new array of exactly bytes bytes copied from zero-based file offset address.
    ''' FileGet positions in binary mode are 1-based, so byte ad is fetched from position address +
    ''' ad; address 0 reads positions 1 to bytes.
    ''' </summary>
    Public Function readFlashData(ByVal fno As Integer, ByVal address As Long, ByVal bytes As Integer) As Byte()
        Dim flshData(bytes - 1) As Byte
        Dim ad As Integer

        Try
            For ad = 1 To bytes
                FileGet(fno, flshData(ad - 1), address + ad)
            Next

        Catch ex As Exception
            Debug.Print("address " & address & " " & bytes)
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + Microsoft.VisualBasic.vbCrLf + ex.StackTrace)
            ' The error is logged and rethrown, so ReadLogBin's Catch stops the whole import.
            Throw

        End Try
        Return flshData
    End Function

    ''' <summary>
    ''' Reads ln bytes from st as characters, one per byte, turning zero bytes into spaces so
    ''' fixed-width fields keep their length. Hex bytes 41 42 00 00 give "AB  ". Callers trim where
    ''' needed.
    ''' </summary>
    Public Function logStr(ByVal vData() As Byte, ByVal st As Integer, ByVal ln As Integer) As String
        Dim i As Integer
        Dim nm As String

        nm = ""
        For i = st To st + ln - 1
            If vData(i) = 0 Then
                nm = nm & " "
            Else
                nm = nm & Chr(vData(i))
            End If
        Next

        Return nm
    End Function

    ''' <summary>
    ''' The six bytes from st hold a two-digit year, then month, day, hour, minute and second, as
    ''' binary numbers.
    ''' </summary>
    Public Function logDate(ByVal vData() As Byte, ByVal st As Integer) As Date
        Dim wYear As String = ""
        Dim wMonth As String = ""
        Dim wDay As String = ""
        Dim wHour As String = ""
        Dim wMin As String = ""
        Dim wSec As String = ""
        Try

            ' The year byte is padded and cut to two digits, then prefixed with 20: 5 gives
            ' "2005", and 23 gives "2023".
            wYear = "20" & Microsoft.VisualBasic.Right("0" & vData(st), 2)
            wMonth = vData(st + 1)
            wDay = vData(st + 2)
            wHour = vData(st + 3)
            wMin = vData(st + 4)
            wSec = vData(st + 5)

            ' The string is converted to Date implicitly (Option Strict Off) using the current
            ' culture. Bytes that form no valid date, such as month 0, make the conversion throw.
            Return wYear & "/" & wMonth & "/" & wDay & " " & wHour & ":" & wMin & ":" & wSec

        Catch ex As Exception
            Debug.Print("Invalid " & wYear & "/" & wMonth & "/" & wDay & " " & wHour & ":" & wMin & ":" & wSec)
            ' Fallback for undecodable dates, so a bad date does not abort the record.
            Return #1/1/1900#
        End Try
    End Function

    ''' <summary>
    ''' Writes the current sdmHeader and all seven sdmGas slots as one SDMRESULT row, returning True
    ''' only when a row was inserted. A record already present, matched by serial number, time and
    ''' item, is skipped and gives False, so the same log can be imported again without duplicates.
    ''' Any error is logged, the transaction is rolled back and False is returned.
    ''' </summary>
    Private Function InsertData() As Boolean
        Dim bOK As Boolean = False
        Dim serialNo As String = sdmHeader.SERIALNO
        Dim strSQL As String
        ' TIMEDATE goes through a string and back through CDate so it can be formatted for the
        ' date literal below.
        Dim timedate As String = sdmHeader.TIMEDATE
        Dim item As Integer = sdmHeader.ITEM
        ' 7, the number of sdmGas slots. The column and value loops both depend on it, so the
        ' table needs the column groups GAS1 to GAS7.
        Dim cnt As Integer = UBound(sdmGas) + 1

        '======================
        Dim oledbcon As DockingE2.General.OleDbCon = Nothing
        Try
            oledbcon = New DockingE2.General.OleDbCon(g_Setting.DataLocation, "<DB_PASSWORD>", 1000, 10)

            strSQL = "SELECT * FROM SDMRESULT "
            strSQL = strSQL & " WHERE SERIALNO = '" & serialNo.Replace("'", "''") & "'"
            ' Quotes in the serial are doubled; the time is embedded as a #...# date literal in
            ' LocaleDateFormat.
            strSQL = strSQL & " AND TIMEDATE = #" & Format(CDate(timedate), LocaleDateFormat) & "#"
            strSQL = strSQL & " AND ITEM = " & item

            ' Insert only when the duplicate check returns 0.
            If oledbcon.SelectSqlScalar(strSQL) = 0 Then


                ' The transaction spans the SEQNO lookup and the insert, so both happen as one
                ' unit.
                oledbcon.BeginTrans()


                ' SEQNO is one above the current maximum. On an empty table MAX returns NULL,
                ' which is handled below as 1.
                strSQL = "SELECT MAX(SEQNO)+1 AS NEW_SAMPLE_NO FROM SDMRESULT"
                Dim NewSampleNo As Object = oledbcon.SelectSqlScalar(strSQL)


                Dim NEW_SEQNO As Integer
                If NewSampleNo Is System.DBNull.Value Then
                    NEW_SEQNO = 1
                Else
                    NEW_SEQNO = CInt(NewSampleNo)
                End If

                strSQL = ""
                strSQL = strSQL & "INSERT INTO SDMRESULT ("

                strSQL = strSQL & "SEQNO,"
                strSQL = strSQL & "YOBI1,"
                strSQL = strSQL & "MODEL,"
                strSQL = strSQL & "SERIALNO,"
                strSQL = strSQL & "STATIONID,"
                strSQL = strSQL & "USERID,"
                strSQL = strSQL & "MODELSM,"
                strSQL = strSQL & "SERIALSM,"
                strSQL = strSQL & "TIMEDATE,"
                strSQL = strSQL & "ITEM,"
                strSQL = strSQL & "JUDGE,"
                strSQL = strSQL & "SENSOR_CNT,"
                strSQL = strSQL & "TEMPERATURE,"
                strSQL = strSQL & "HUMIDITY,"
                strSQL = strSQL & "NEXTDATE,"
                strSQL = strSQL & "YOBI2,"

                ' 28 columns per slot, named GAS<n><field> with n from 1 to 7; the last one gets
                ' no trailing comma.
                For i As Integer = 1 To cnt
                    strSQL = strSQL & "GAS" & CStr(i) & "NAME,"
                    strSQL = strSQL & "GAS" & CStr(i) & "ENABLE,"
                    strSQL = strSQL & "GAS" & CStr(i) & "FULL,"
                    strSQL = strSQL & "GAS" & CStr(i) & "POINT,"
                    strSQL = strSQL & "GAS" & CStr(i) & "UNIT,"
                    strSQL = strSQL & "GAS" & CStr(i) & "WARNING,"
                    strSQL = strSQL & "GAS" & CStr(i) & "POINT1,"
                    strSQL = strSQL & "GAS" & CStr(i) & "UNIT1,"
                    strSQL = strSQL & "GAS" & CStr(i) & "ALARM,"
                    strSQL = strSQL & "GAS" & CStr(i) & "POINT2,"
                    strSQL = strSQL & "GAS" & CStr(i) & "UNIT2,"
                    strSQL = strSQL & "GAS" & CStr(i) & "THIRD,"
                    strSQL = strSQL & "GAS" & CStr(i) & "POINT3,"
                    strSQL = strSQL & "GAS" & CStr(i) & "UNIT3,"
                    strSQL = strSQL & "GAS" & CStr(i) & "APPLIED_ZERO,"
                    strSQL = strSQL & "GAS" & CStr(i) & "POINT0,"
                    strSQL = strSQL & "GAS" & CStr(i) & "UNIT0,"
                    strSQL = strSQL & "GAS" & CStr(i) & "APPLIED,"
                    strSQL = strSQL & "GAS" & CStr(i) & "POINT4,"
                    strSQL = strSQL & "GAS" & CStr(i) & "UNIT4,"
                    strSQL = strSQL & "GAS" & CStr(i) & "BEFORE_ZERO,"
                    strSQL = strSQL & "GAS" & CStr(i) & "AFTER_ZERO,"
                    strSQL = strSQL & "GAS" & CStr(i) & "ZERO_JUDGE,"
                    strSQL = strSQL & "GAS" & CStr(i) & "BEFORE,"
                    strSQL = strSQL & "GAS" & CStr(i) & "AFTER,"
                    strSQL = strSQL & "GAS" & CStr(i) & "JUDGE,"
                    strSQL = strSQL & "GAS" & CStr(i) & "TIME,"
                    strSQL = strSQL & "GAS" & CStr(i) & "YOBI" _
                            & (CType(IIf(i = cnt, "", ","), String))
                Next i

                strSQL = strSQL & ") VALUES ("

                ' Values must follow exactly the column order above. SEQNO is added directly as a
                ' number; every other value goes through Val2SqlStr.
                strSQL = strSQL & NEW_SEQNO & ", "
                strSQL = strSQL & oledbcon.Val2SqlStr(sdmHeader.YOBI1) & ", "
                strSQL = strSQL & oledbcon.Val2SqlStr(sdmHeader.MODEL) & ", "
                strSQL = strSQL & oledbcon.Val2SqlStr(sdmHeader.SERIALNO) & ", "
                strSQL = strSQL & oledbcon.Val2SqlStr(sdmHeader.STATIONID) & ", "
                strSQL = strSQL & oledbcon.Val2SqlStr(sdmHeader.USERID) & ", "
                strSQL = strSQL & oledbcon.Val2SqlStr(sdmHeader.MODELSM) & ", "
                strSQL = strSQL & oledbcon.Val2SqlStr(sdmHeader.SERIALSM) & ", "
                strSQL = strSQL & oledbcon.Val2SqlStr(sdmHeader.TIMEDATE) & ", "
                strSQL = strSQL & oledbcon.Val2SqlStr(sdmHeader.ITEM) & ", "
                strSQL = strSQL & oledbcon.Val2SqlStr(sdmHeader.JUDGE) & ", "
                strSQL = strSQL & oledbcon.Val2SqlStr(sdmHeader.SENSOR_CNT) & ", "
                strSQL = strSQL & oledbcon.Val2SqlStr(sdmHeader.TEMPERATURE) & ", "
                strSQL = strSQL & oledbcon.Val2SqlStr(sdmHeader.HUMIDITY) & ", "
                strSQL = strSQL & oledbcon.Val2SqlStr(sdmHeader.NEXTDATE) & ", "
                strSQL = strSQL & oledbcon.Val2SqlStr(sdmHeader.YOBI2) & ", "

                For i As Integer = 0 To cnt - 1
                    With sdmGas(i)
                        strSQL = strSQL & oledbcon.Val2SqlStr(.NAME) & ", "
                        strSQL = strSQL & oledbcon.Val2SqlStr(.ENABLE) & ", "
                        strSQL = strSQL & oledbcon.Val2SqlStr(.FULL) & ", "
                        strSQL = strSQL & oledbcon.Val2SqlStr(.POINT) & ", "
                        strSQL = strSQL & oledbcon.Val2SqlStr(.UNIT) & ", "
                        strSQL = strSQL & oledbcon.Val2SqlStr(.WARNING) & ", "
                        strSQL = strSQL & oledbcon.Val2SqlStr(.POINT1) & ", "
                        strSQL = strSQL & oledbcon.Val2SqlStr(.UNIT1) & ", "
                        strSQL = strSQL & oledbcon.Val2SqlStr(.ALARM) & ", "
                        strSQL = strSQL & oledbcon.Val2SqlStr(.POINT2) & ", "
                        strSQL = strSQL & oledbcon.Val2SqlStr(.UNIT2) & ", "
                        strSQL = strSQL & oledbcon.Val2SqlStr(.THIRD) & ", "
                        strSQL = strSQL & oledbcon.Val2SqlStr(.POINT3) & ", "
                        strSQL = strSQL & oledbcon.Val2SqlStr(.UNIT3) & ", "
                        strSQL = strSQL & oledbcon.Val2SqlStr(.APPLIED_ZERO) & ", "
                        strSQL = strSQL & oledbcon.Val2SqlStr(.POINT0) & ", "
                        strSQL = strSQL & oledbcon.Val2SqlStr(.UNIT0) & ", "
                        strSQL = strSQL & oledbcon.Val2SqlStr(.APPLIED) & ", "
                        strSQL = strSQL & oledbcon.Val2SqlStr(.POINT4) & ", "
                        strSQL = strSQL & oledbcon.Val2SqlStr(.UNIT4) & ", "
                        strSQL = strSQL & oledbcon.Val2SqlStr(.BEFORE_ZERO) & ", "
                        strSQL = strSQL & oledbcon.Val2SqlStr(.AFTER_ZERO) & ", "
                        strSQL = strSQL & oledbcon.Val2SqlStr(.ZERO_JUDGE) & ", "
                        strSQL = strSQL & oledbcon.Val2SqlStr(.BEFORE) & ", "
                        strSQL = strSQL & oledbcon.Val2SqlStr(.AFTER) & ", "
                        strSQL = strSQL & oledbcon.Val2SqlStr(.JUDGE) & ", "
                        strSQL = strSQL & oledbcon.Val2SqlStr(.TIME) & ", "
                        ' After the last slot, the statement is closed with ");" instead of a
                        ' separator.
                        strSQL = strSQL & oledbcon.Val2SqlStr(.YOBI) _
                                & (CType(IIf(i = cnt - 1, ");", ", "), String))
                    End With
                Next i


                oledbcon.ExecuteSql(strSQL)

                ' Reached only when ExecuteSql did not throw, so bOK becomes True only after the
                ' commit.
                oledbcon.CommitTrans()

                bOK = True
            End If
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + Microsoft.VisualBasic.vbCrLf + ex.StackTrace)
            ' Rolls back only if the connection was created; a failure in the constructor leaves
            ' oledbcon as Nothing.
            If (Not oledbcon Is Nothing) Then
                oledbcon.RollbackTrans()
            End If
        Finally
            If (Not oledbcon Is Nothing) Then
                ' The connection is closed on every path, including duplicates and errors.
                oledbcon.Disconnect()
            End If
        End Try
        '======================

        Return bOK
    End Function

    ''' <summary>
    ''' Checksum for a command frame. It subtracts every character code and keeps the low 8 bits, so
    ''' the frame's codes plus the checksum add to a multiple of 256. strCmd is ByRef but not
    ''' modified.
    ''' </summary>
    Public Function CalcSum(ByRef strCmd As String) As Integer
        Dim sum As Integer = 0

        For i As Integer = 0 To strCmd.Length - 1
            sum -= Asc(strCmd(i))
        Next
        ' Example: "AB" gives 0 - 65 - 66 = -131, and -131 And &HFF = 125 (hex 7D). Callers print
        ' it with Hex and pad it to two digits, so 10 becomes "0A".
        sum = sum And &HFFI

        Return sum
    End Function

    ''' <summary>
    ''' Strips the fixed frame parts: the first 10 characters (STX plus a 9-character prefix such as
    ''' "0000R2,R,") and the last 4 (ETX, two checksum digits, EOT). Replies of 14 characters or
    ''' fewer give an empty string.
    ''' </summary>
    Public Function GetCmdData(ByRef strCmd As String) As String
        If strCmd.Length > 14 Then
            ' Example: a 20-character reply yields the 6 characters at positions 10 to 15.
            Return strCmd.Substring(10, strCmd.Length - 14)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Sends one text frame and collects the reply text into strRecvData. Returns True when a
    ''' received chunk contains EOT; on timeout it returns False with strRecvData emptied. In DEBUG
    ''' log mode, both directions are appended to a per-address daily log file.
    ''' </summary>
    Public Function SendCommand(ByRef objSck As TcpClient, ByVal strCmd As String, ByRef strRecvData As String, ByVal ip As String) As Boolean
        Dim bRet As Boolean = False

        strRecvData = ""

        '送信
        Dim stm As NetworkStream = objSck.GetStream()
        ' The frame is sent as Shift-JIS, but replies are decoded as ASCII.
        Dim bufByt() As Byte = System.Text.Encoding.GetEncoding("SHIFT-JIS").GetBytes(strCmd)
        stm.Write(bufByt, 0, bufByt.GetLength(0))

        ' The log file is StartupDirectory\log\SDM-PC3 + address + Command + date as yyyyMMdd +
        ' .log. The date is the first 10 characters of the sortable "s" format with the dashes
        ' removed. Logging errors are swallowed so they cannot affect the exchange.
        If g_AppLog.Mode = AppLog.EnumLogMode.DEBUG Then
            Try
                ' ログファイル出力
                Dim strFilename As String = StartupDirectory & "\log\SDM-PC3" & ip & "Command" & Format(Now, "s").Substring(0, 10).Replace("-", "") & ".log"
                Dim log As New System.IO.FileStream(strFilename, IO.FileMode.Append)
                Dim apnt As New System.IO.StreamWriter(log, System.Text.Encoding.Default)
                apnt.WriteLine(Format(Now, "HH:mm:ss.ff") & " > " & ReplaceEscStr(strCmd))
                apnt.Close()
                apnt = Nothing
                log = Nothing
            Catch ex As Exception
            End Try
        End If

        '応答受信
        Dim strRecv As String
        Dim recvData() As Byte
        Dim i As Integer
        Dim dtStr As Date = Now
        Do
            ' Gives up when the Seconds component of the elapsed time exceeds 5, that is, after
            ' roughly 6 seconds without EOT.
            If Now.Subtract(dtStr).Seconds > 5 Then Exit Do

            ' Reads exactly what is already buffered and appends it. Polling every 10 ms avoids
            ' blocking on Read.
            If objSck.Available > 0 Then
                ReDim recvData(objSck.Available - 1)
                stm.Read(recvData, 0, recvData.GetLength(0))
                strRecv = System.Text.Encoding.ASCII.GetString(recvData)
                strRecvData &= strRecv

                ' EOT is searched for in the newest chunk only; since EOT ends a frame, it arrives
                ' in the last chunk.
                i = InStr(strRecv, EOT)
                If i > 0 Then
                    bRet = True
                    Exit Do
                End If

                '直前にbreak(=i>0)せず検索を実行してしまうケースを回避するため
                '検索実行不要なタイミングを変数で判別
                i = 0

            End If
            Threading.Thread.Sleep(10)
            i = i + 10
        Loop

        ' Partial data is discarded on timeout, so callers never parse an incomplete reply.
        If bRet = False Then
            strRecvData = ""
        End If


        If g_AppLog.Mode = AppLog.EnumLogMode.DEBUG Then
            Try
                ' ログファイル出力
                Dim strFilename As String = StartupDirectory & "\log\SDM-PC3" & ip & "Command" & Format(Now, "s").Substring(0, 10).Replace("-", "") & ".log"
                Dim log As New System.IO.FileStream(strFilename, IO.FileMode.Append)
                Dim apnt As New System.IO.StreamWriter(log, System.Text.Encoding.Default)
                apnt.WriteLine(Format(Now, "HH:mm:ss.ff") & " < " & ReplaceEscStr(strRecvData))
                apnt.Close()
                apnt = Nothing
                log = Nothing
            Catch ex As Exception
            End Try
        End If

        Return bRet
    End Function

    ''' <summary>
    ''' Variant for binary replies. The caller supplies RecvData already sized to hold ReceiveLen
    ''' bytes, and the function returns True only when exactly ReceiveLen bytes have arrived within
    ''' the timeout. RecvData is filled in place and not cleared on failure.
    ''' </summary>
    Public Function SendCommandResBin(ByRef objSck As TcpClient, ByVal strCmd As String, ByRef RecvData() As Byte, ByVal ip As String, ByVal ReceiveLen As Integer) As Boolean
        Dim bRet As Boolean = False

        '送信
        Dim stm As NetworkStream = objSck.GetStream()
        Dim bufByt() As Byte = System.Text.Encoding.GetEncoding("SHIFT-JIS").GetBytes(strCmd)
        stm.Write(bufByt, 0, bufByt.GetLength(0))

        If g_AppLog.Mode = AppLog.EnumLogMode.DEBUG Then
            Try
                ' ログファイル出力
                Dim strFilename As String = StartupDirectory & "\log\SDM-PC3" & ip & "Command" & Format(Now, "s").Substring(0, 10).Replace("-", "") & ".log"
                Dim log As New System.IO.FileStream(strFilename, IO.FileMode.Append)
                Dim apnt As New System.IO.StreamWriter(log, System.Text.Encoding.Default)
                apnt.WriteLine(Format(Now, "HH:mm:ss.ff") & " > " & ReplaceEscStr(strCmd))
                apnt.Close()
                apnt = Nothing
                log = Nothing
            Catch ex As Exception
            End Try
        End If

        '応答受信
        Dim sTmp As String = ""
        Dim staLen As Integer = 0
        Dim availData() As Byte
        Dim dtStr As Date = Now
        Do
            If Now.Subtract(dtStr).Seconds > 5 Then Exit Do

            If objSck.Available > 0 Then
                Debug.Print(objSck.Available)
                ReDim availData(objSck.Available - 1)
                Debug.Print("dat=" & availData.GetLength(0))

                ' Reads straight into the caller's buffer at the current fill position; availData
                ' only sizes the read. Reading more than RecvData can hold throws.
                stm.Read(RecvData, staLen, availData.GetLength(0))
                staLen = staLen + availData.GetLength(0)

                ' Once at least 18 bytes are in, the 4 characters at offset 10 are kept as a label
                ' for the debug log line.
                If sTmp = "" AndAlso staLen >= 18 Then
                    sTmp = System.Text.Encoding.ASCII.GetString(RecvData, 10, 4)
                End If

                ' Completion requires the byte count to equal ReceiveLen exactly.
                If staLen = ReceiveLen Then bRet = True : Exit Do

            End If
            ' DoEvents keeps the UI responsive while polling.
            Application.DoEvents()
            Threading.Thread.Sleep(10)

        Loop


        If g_AppLog.Mode = AppLog.EnumLogMode.DEBUG Then
            Try
                ' ログファイル出力
                Dim strFilename As String = StartupDirectory & "\log\SDM-PC3" & ip & "Command" & Format(Now, "s").Substring(0, 10).Replace("-", "") & ".log"
                Dim log As New System.IO.FileStream(strFilename, IO.FileMode.Append)
                Dim apnt As New System.IO.StreamWriter(log, System.Text.Encoding.Default)
                ' Short replies (15 bytes or fewer) are logged as text; longer ones are logged
                ' only as the label and byte count.
                If staLen <= 15 Then
                    apnt.WriteLine(Format(Now, "HH:mm:ss.ff") & " > " & ReplaceEscStr(System.Text.Encoding.ASCII.GetString(RecvData, 0, staLen)))
                Else
                    apnt.WriteLine(Format(Now, "HH:mm:ss.ff") & " < binary " & sTmp & ":" & staLen)
                End If

                apnt.Close()
                apnt = Nothing
                log = Nothing
            Catch ex As Exception
            End Try
        End If

        Return bRet
    End Function
    ''' <summary>
    ''' ByRef, so the caller's variable is set to Nothing after closing. Calling it with Nothing
    ''' does nothing.
    ''' </summary>
    Public Sub SockSafeClose(ByRef objSck As TcpClient)
        If Not objSck Is Nothing Then
            objSck.Close()
            objSck = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Result of PingSDM. PingSDM never returns None or PingSuccess, because a successful ping is
    ''' always turned into NotSdm or IsSdm.
    ''' </summary>
    Public Enum PingSdmStatus
        None
        IsSdm
        NotSdm
        PingSuccess
        Unreachable
        Timeout
        UnknownError
        SystemError
    End Enum

    ''' <summary>
    ''' Display text for a PingSdmStatus; an undefined value gives an empty string.
    ''' </summary>
    Public Function PingSdmMsg(ByVal reason As PingSdmStatus) As String
        Select Case reason
            Case PingSdmStatus.None : Return "None"
            Case PingSdmStatus.IsSdm : Return "Is SDM"
            Case PingSdmStatus.NotSdm : Return "Not SDM"
            Case PingSdmStatus.PingSuccess : Return "Ping Success"
            Case PingSdmStatus.SystemError : Return "System Error"
            Case PingSdmStatus.Timeout : Return "Timeout"
            Case PingSdmStatus.UnknownError : Return "Unknown Error"
            Case PingSdmStatus.Unreachable : Return "Unreachable"
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Classifies an address in two stages: an ICMP ping, then, only if it answers, a TCP query for
    ''' the device name and ID number 0. tmpSno receives 20 characters of the second reply and is
    ''' left unchanged if any step fails. A socket passed in is used and left open. When none is
    ''' passed, one is created and closed here, and the caller's variable ends as Nothing.
    ''' </summary>
    Public Function PingSDM(ByVal IP As String, ByRef tmpSno As String, Optional ByRef objSck As TcpClient = Nothing) As PingSdmStatus
        Dim bOpen As Boolean
        Dim bRet As Boolean = False
        Dim reason As PingSdmStatus = PingSdmStatus.None
        Try
            Dim ping As New System.Net.NetworkInformation.Ping
            ' Ping.Send uses its default timeout. Any exception, such as an unresolvable host
            ' name, yields SystemError.
            Dim reply As System.Net.NetworkInformation.PingReply = ping.Send(IP)
            Select Case reply.Status
                Case System.Net.NetworkInformation.IPStatus.Success
                    bRet = True
                    reason = PingSdmStatus.PingSuccess
                Case System.Net.NetworkInformation.IPStatus.DestinationHostUnreachable
                    reason = PingSdmStatus.Unreachable
                Case System.Net.NetworkInformation.IPStatus.TimedOut
                    reason = PingSdmStatus.Timeout
                Case Else
                    reason = PingSdmStatus.UnknownError
            End Select
        Catch ex As Exception
            reason = PingSdmStatus.SystemError
        End Try

        ' From here the answer is at best NotSdm until the name check passes.
        If reason = PingSdmStatus.PingSuccess Then
            reason = PingSdmStatus.NotSdm
            If objSck Is Nothing Then
                objSck = New TcpClient
                bOpen = True
            Else
                bOpen = False
            End If

            Dim strCmd As String
            Dim strData As String

            Try
                ' Connection failures are logged in the Catch below and leave the result as
                ' NotSdm.
                objSck.Connect(IP, LANPORT)

                'P157
                strCmd = STX & "0000R2,R," & ETX
                ' The checksum covers STX through ETX and is appended as two hex digits followed
                ' by EOT.
                strData = Hex(CalcSum(strCmd))
                strData = strData.PadLeft(2, "0")
                strCmd &= strData & EOT
                ' strData is reused: SendCommand overwrites it with the reply frame.
                bRet = SendCommand(objSck, strCmd, strData, IP)

                ' The reply's data part must contain one of the listed model names. The InStr
                ' positions are combined with Or, so any nonzero position counts as a match.
                If bRet Then
                    '装置名はSDM-Force/SDM-04/SDM-GW3/SDM-6100/SDM-9000/SDM-EAGLE3しか対応できない
                    If (InStr(GetCmdData(strData), "SDM-Force") Or _
                        InStr(GetCmdData(strData), "SDM-04") Or _
                        InStr(GetCmdData(strData), "SDM-GW3") Or _
                        InStr(GetCmdData(strData), "SDM-6100") Or _
                        InStr(GetCmdData(strData), "SDM-9000") Or _
                        InStr(GetCmdData(strData), "SDM-EAGLE3")) Then

                        reason = PingSdmStatus.IsSdm

                        'P178
                        strCmd = STX & "0000IN,R,0" & ETX                'ID  ID番号0
                        ' Second query, built the same way, for the ID record. Its result changes
                        ' only tmpSno, not reason.
                        strData = Hex(CalcSum(strCmd))
                        strData = strData.PadLeft(2, "0")
                        strCmd &= strData & EOT
                        bRet = SendCommand(objSck, strCmd, strData, IP)
                        If Not bRet Then
                        Else
                            ' Takes 20 characters from position 12 of the raw reply frame. A reply
                            ' shorter than 32 characters throws, which is logged and leaves tmpSno
                            ' unchanged while reason stays IsSdm.
                            tmpSno = strData.Substring(12, 20)
                        End If

                    End If
                End If
            Catch ex As Exception
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message + Microsoft.VisualBasic.vbCrLf + ex.StackTrace)
            Finally
                ' Only a socket created here is closed, so a caller-supplied connection stays
                ' usable for further commands.
                If bOpen Then
                    SockSafeClose(objSck)
                End If
            End Try
        End If

        Return reason
    End Function

End Module
