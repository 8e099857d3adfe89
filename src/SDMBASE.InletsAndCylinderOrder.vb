' Reads and writes device settings by exchanging command frames through MakeCmdStrAndSendCmdStr,
' then caches what each reply holds in class fields: inlet values, a cylinder snapshot control, a
' per-sensor list, notice-day settings, the cylinder gas order and the date format. It can also
' request power-off. Every command method first sets m_CommTimeOut from the shared settings, then
' sends a two-letter command with an R or W mode and a payload. It parses the reply at fixed
' offsets, where the payload starts at index 10 and the last four characters are trimmed. Any
' non-normal communication status is passed back unchanged, and any exception during send or parse
' becomes -9. The properties expose the cached data that these reads and writes fill in.
Imports DockingE2.BaseCradle
Imports DockingE2.BaseCommunication
Imports System.Math

Partial Public Class SDMBASE
    Inherits BaseCradle

    ''' <summary>
    ''' Count of entries in mOrder, kept in step only by RedimOrder.
    ''' </summary>
    ReadOnly Property OrderCnt() As Integer
        Get
            Return mOrderCnt
        End Get
    End Property

    ''' <summary>
    ''' Index is untyped, so any value the array indexer accepts works, and an out-of-range index
    ''' throws.
    ''' </summary>
    Property Order(ByVal Index) As StructureOrder
        Get
            Return mOrder(Index)
        End Get
        Set(ByVal Value As StructureOrder)
            mOrder(Index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Updates only the GASsolenoid member of the indexed mOrder entry and leaves its other members
    ''' unchanged.
    ''' </summary>
    WriteOnly Property GASsolenoid(ByVal Index) As Integer
        Set(ByVal value As Integer)
            mOrder(Index).GASsolenoid = value
        End Set
    End Property

    WriteOnly Property RedimOrder() As Integer
        Set(ByVal value As Integer)
            ' ReDim without Preserve discards all existing entries. VB treats value as the upper
            ' bound, so value 5 gives six entries and OrderCnt becomes 6.
            ReDim mOrder(value)
            mOrderCnt = mOrder.Length
        End Set
    End Property

    '=======================================================================
    '= Class : Inlet RO
    '= 2007.12.22
    '=======================================================================

    Friend Function InletRead(ByVal idx As Integer) As Integer
        Dim RTN As Integer
        Dim Value As String = ""


        Try
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA

            ' The reply carries the device's own inlet number at index 10 and a two-character
            ' value at indexes 12–13.
            RTN = MakeCmdStrAndSendCmdStr("IC", "R", idx, ChrW(4), Value, "01")

            If RTN <> mcComStat.NORMAL Then
                Return RTN
            End If

            ' idx is overwritten by the 1-based inlet number from the reply. A reply digit of '2'
            ' therefore stores into Inlet(1), whatever slot was requested.
            idx = CInt(Value.Substring(10, 1)) - 1

            Inlet(idx) = Value.Substring(12, 2)

            Return 0

        Catch ex As Exception
            Return -9
        End Try

    End Function

    Friend Function InletWrite(ByVal idx As Integer, ByVal dat As Integer) As Integer
        Dim RTN As Integer
        Dim Value As String = ""


        Try
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA

            ' Payload is the inlet index, a comma and dat padded to at least two digits, so idx 3
            ' and dat 5 send "3,05". A value of 123 stays "123".
            RTN = MakeCmdStrAndSendCmdStr("IC", "W", idx & "," & CStr(dat).PadLeft(2, "0"c), ChrW(4), Value, "01")

            If RTN <> mcComStat.NORMAL Then
                Return RTN
            End If

            idx = CInt(Value.Substring(10, 1)) - 1

            Inlet(idx) = Value.Substring(12, 2)

            Return 0

        Catch ex As Exception
            Return -9
        End Try

    End Function

    '* 2009.12.24
    '* No entry changes during running SEQraum 
    Friend Function CylinderOrderCtrl(ByVal dat As String) As Integer
        Dim RTN As Integer
        Dim Value, Cmd As String


        Try
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA

            ' dat "Z" is sent as command CY with mode Z, and every other dat goes out as CZ with
            ' dat as the mode.
            Cmd = "CZ"
            If dat = "Z" Then Cmd = "CY"

            Value = ""
            RTN = MakeCmdStrAndSendCmdStr(Cmd, dat, "", ChrW(4), Value, "01")
            If RTN <> mcComStat.NORMAL Then
                Return RTN
            End If

            ' An acknowledged reply has the ACK character at index 10. Anything else yields 9 and
            ' leaves m_czMode and the backups untouched.
            If Value.Substring(10, 1) <> chrACK Then
                RTN = 9
            Else
                ' "S" sets m_czMode and snapshots the current 12 cylinders, their 12×6 gas table
                ' and 4 inlets into the backup arrays. Any other acknowledged dat, including "Z",
                ' only clears m_czMode.
                If dat = "S" Then
                    m_czMode = True
                    For i As Integer = 1 To 12
                        m_CylinderBackup(i - 1) = m_Cylinder(i - 1)
                    Next i
                    For i As Integer = 1 To 12
                        For j As Integer = 1 To 6
                            m_CylinderGasBackup(i - 1, j - 1) = m_CylinderGas(i - 1, j - 1)
                        Next j
                    Next i
                    For i As Integer = 1 To 4
                        m_InletBackup(i - 1) = m_Inlet(i - 1)
                    Next i
                    g_AppLog.WriteLine(General.AppLog.EnumLogMode.DEBUG, "保持")
                Else
                    m_czMode = False
                End If
                RTN = 0
            End If

            Return RTN

        Catch ex As Exception
            Return -9
        End Try

    End Function

    Friend Function UseItRead() As Integer
        Dim RTN As Integer
        Dim dat, Cmd, Value As String

        Try
            ' Serializes concurrent calls of this method. The early Return inside the block still
            ' releases the lock.
            SyncLock "UseItRead"
                m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA

                Cmd = "LZ"
                dat = ""
                Value = ""
                RTN = MakeCmdStrAndSendCmdStr(Cmd, "R", dat, ChrW(4), Value, "01")

                If RTN <> mcComStat.NORMAL Then
                    Return RTN
                End If

                Debug.Print(Device.SerialNumber.Read)

                ' Mid is 1-based, so start 11 skips the 10 header characters and the length also
                ' drops the 4 trailing ones. A 30-character reply leaves 16 payload characters.
                Value = Mid(Value, 11, Len(Value) - 10 - 4)

                Dim strA As Array
                ' Each comma-separated item goes into the same position of m_LZ. More items than
                ' m_LZ can hold throws and returns -9.
                strA = Split(Value, ",")
                For i As Integer = 0 To strA.Length - 1
                    m_LZ(i) = strA(i)
                    Debug.Print(m_LZ(i))
                Next i

                Return 0
            End SyncLock

        Catch ex As Exception
            Return -9
        End Try

    End Function

    Friend Function UseItWrite(ByVal dat() As Byte) As Integer
        Dim RTN As Integer
        Dim Value, strCmd, Cmd, Dat2 As String

        Try
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA


            strCmd = ""
            Cmd = "LZ"
            Dat2 = ""
            ' Each byte becomes at least two digits, joined by commas, so {3, 12} sends "03,12".
            ' strCmd is empty only before the first item, which avoids a leading comma.
            For i As Integer = 0 To dat.Length - 1
                Dat2 &= strCmd & dat(i).ToString("D2")
                strCmd = ","

            Next

            Value = ""
            RTN = MakeCmdStrAndSendCmdStr(Cmd, "W", Dat2, ChrW(4), Value, "01")
            If RTN <> mcComStat.NORMAL Then
                Return RTN
            End If
            ' A missing ACK here returns -3, and m_LZ keeps its previous contents.
            If Value.Substring(10, 1) <> chrACK Then
                Return -3
            End If
            ' m_LZ now refers to the caller's array itself, so later changes the caller makes to
            ' dat also show in m_LZ.
            m_LZ = dat
            Debug.Print(Device.SerialNumber.Read)
            For i As Integer = 1 To Device.SensorCount
                Debug.Print(m_LZ(i - 1))
            Next
            Return 0

        Catch ex As Exception
            Return -9
        End Try

    End Function

    '=======================================================================
    '= Class : IW
    '= 05.09.24
    '=======================================================================


    Public Property noticeDays() As IWnotice
        Get
            Return m_notice
        End Get
        Set(ByVal value As IWnotice)
            m_notice = value
        End Set
    End Property


    Friend Function noticeDaysRead() As Integer
        Dim RTN As Integer
        Dim Cmd, Dat, Value As String
        Dim strA As Array


        Try
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA

            Cmd = "IW"
            Dat = ""
            Value = ""
            RTN = MakeCmdStrAndSendCmdStr(Cmd, "R", Dat, ChrW(4), Value, "01")

            If RTN <> mcComStat.NORMAL Then
                Return RTN
            End If
            ' Strips the 10-character header; the next line drops the 4 trailing characters,
            ' leaving the comma-separated payload.
            Value = Value.Substring(10)
            Value = Mid(Value, 1, Len(Value) - 4)
            strA = Split(Value, ",")
            ' Fields come in on/off and remaining-days pairs for Bump, Calibration and Cylinder.
            ' Only "1" means on. Fewer than six fields throws and returns -9.
            m_notice.Bump.OnOff = IIf(strA(0) = "1", True, False)
            m_notice.Bump.RemainingDays = strA(1)
            m_notice.Calibration.OnOff = IIf(strA(2) = "1", True, False)
            m_notice.Calibration.RemainingDays = strA(3)
            m_notice.Cylinder.OnOff = IIf(strA(4) = "1", True, False)
            m_notice.Cylinder.RemainingDays = strA(5)

            Return 0

        Catch ex As Exception
            Return -9
        End Try

    End Function

    Friend Function noticeDaysWrite(ByVal dat As String) As Integer
        Dim RTN As Integer
        Dim Cmd, Value As String
        Dim strA As Array

        Try
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA

            Cmd = "IW"
            Value = ""
            RTN = MakeCmdStrAndSendCmdStr(Cmd, "W", dat, ChrW(4), Value, "01")

            If RTN <> mcComStat.NORMAL Then
                Return RTN
            End If


            ' The write reply is parsed exactly like noticeDaysRead, so m_notice reflects what the
            ' device reports back rather than the dat that was sent.
            Value = Value.Substring(10)
            Value = Mid(Value, 1, Len(Value) - 4)
            strA = Split(Value, ",")
            m_notice.Bump.OnOff = IIf(strA(0) = "1", True, False)
            m_notice.Bump.RemainingDays = strA(1)
            m_notice.Calibration.OnOff = IIf(strA(2) = "1", True, False)
            m_notice.Calibration.RemainingDays = strA(3)
            m_notice.Cylinder.OnOff = IIf(strA(4) = "1", True, False)
            m_notice.Cylinder.RemainingDays = strA(5)

            Return 0

        Catch ex As Exception
            Return -9
        End Try

    End Function

    '=======================================================================
    '= Class : CZ
    '= 05.11.09
    '=======================================================================

    Public ReadOnly Property CylinderOrder() As CZdata
        Get
            Return m_cz

        End Get
    End Property


    Friend Function CylinderOrderRead() As Integer
        Dim RTN As Integer
        Dim Cmd, Dat, Value As String
        Dim strA As Array
        Dim strName As String

        Try
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA
            Cmd = "CZ"
            Dat = ""
            Value = ""
            RTN = MakeCmdStrAndSendCmdStr(Cmd, "R", Dat, ChrW(4), Value, "01")

            If RTN <> mcComStat.NORMAL Then
                Return RTN
            End If
            Value = Value.Substring(10)
            Value = Mid(Value, 1, Len(Value) - 4)
            strA = Split(Value, ",")

            ' Field 0 is the sensor order. Fields 1 to 12 are fixed-width gas records: chars 0–9
            ' name, 10–17 concentration, 18–21 unit, 22 decimal point and 23–24 cylinder number. A
            ' record shorter than 25 characters throws and returns -9.
            m_cz.SensorOrder = strA(0)
            For i As Integer = 1 To 12
                strName = strA(i)
                m_cz.Gas(i - 1).Gasname = strName.Substring(0, 10)
                ' On SDM-Force, an H2 in slot 3 is renamed to the combined form. A CO in slot 4 is
                ' renamed only if slot 3 was just renamed. New names are padded to the
                ' 10-character field width.
                If m_Model = "SDM-Force" Then
                    If i = 3 AndAlso Trim(m_cz.Gas(i - 1).Gasname) = "H2" Then
                        m_cz.Gas(i - 1).Gasname = "H2_CO-H2  "
                    ElseIf i = 4 AndAlso Trim(m_cz.Gas(2).Gasname) = "H2_CO-H2" AndAlso Trim(m_cz.Gas(i - 1).Gasname) = "CO" Then
                        m_cz.Gas(i - 1).Gasname = "CO_CO-H2  "
                    End If
                ElseIf m_Model = "SDM-04" OrElse m_Model = "SDM-GW3" Then
                    ' On SDM-04 or SDM-GW3 with one of the listed device models, the pairing runs
                    ' the other way: CO in slot 1, then H2 in slot 2 only if slot 1 was renamed. A
                    ' null Device skips renaming.
                    If Not Me.Device Is Nothing Then
                        If Me.Device.Model = "CO-04(C-)" OrElse Me.Device.Model = "CO-04BT(C-)" OrElse Me.Device.Model = "GW-3(C-)" Then
                            If i = 1 AndAlso Trim(m_cz.Gas(i - 1).Gasname) = "CO" Then
                                m_cz.Gas(i - 1).Gasname = "CO_CO-H2  "
                            ElseIf i = 2 AndAlso Trim(m_cz.Gas(0).Gasname) = "CO_CO-H2" AndAlso Trim(m_cz.Gas(i - 1).Gasname) = "H2" Then
                                m_cz.Gas(i - 1).Gasname = "H2_CO-H2  "
                            End If
                        End If
                    End If
                End If
                m_cz.Gas(i - 1).concentration = strName.Substring(10, 8)
                m_cz.Gas(i - 1).unit = strName.Substring(18, 4)
                ' A "*" decimal-point marker is stored as -100 instead of a digit.
                If strName.Substring(22, 1) <> "*" Then
                    m_cz.Gas(i - 1).point = strName.Substring(22, 1)
                Else
                    m_cz.Gas(i - 1).point = -100
                End If


                ' A "**" cylinder number is likewise stored as -100.
                If strName.Substring(23, 2) <> "**" Then
                    m_cz.Gas(i - 1).cylinderNo = strName.Substring(23, 2)
                Else
                    m_cz.Gas(i - 1).cylinderNo = -100
                End If
            Next
            Return 0

        Catch ex As Exception
            Return -9
        End Try

    End Function


    '=======================================================================
    '= Class : UW
    '= 07.01.10
    '=
    '= UW - 0 : D1-M DMY
    '=        - 1 : D1-A MDY
    '=        - 3 : D1-J YMD
    '=======================================================================

    Property DateFormat() As Integer
        Get
            Return m_UW
        End Get
        Set(ByVal value As Integer)
            m_UW = value
        End Set
    End Property


    Friend Function DateFormatRead() As Integer
        Dim RTN As Integer
        Dim Cmd, Value As String

        Try
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA

            Cmd = "UW"

            Value = ""
            RTN = MakeCmdStrAndSendCmdStr(Cmd, "R", "", ChrW(4), Value, "01")


            If RTN <> mcComStat.NORMAL Then
                Return RTN
            End If

            ' The date format code is the single character at index 10. The header comment lists 0
            ' DMY, 1 MDY and 3 YMD.
            m_UW = Value.Substring(10, 1)
            Return 0

        Catch ex As Exception
            Return -9
        End Try

    End Function

    Friend Function DateFormatWrite(ByVal dat As Integer) As Integer
        Dim RTN As Integer
        Dim Cmd, Value As String

        Try
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA

            Cmd = "UW"
            Value = ""
            ' The integer code is sent as the payload, and the cached value is taken from the code
            ' echoed in the reply rather than from dat.
            RTN = MakeCmdStrAndSendCmdStr(Cmd, "W", dat, ChrW(4), Value, "01")

            If RTN <> mcComStat.NORMAL Then
                Return RTN
            End If


            m_UW = Value.Substring(10, 1)

            Return 0

        Catch ex As Exception
            Return -9
        End Try

    End Function


    Public Function PowerOffWrite() As Integer
        Dim RTN As Integer
        Dim Cmd, Value As String

        Try
            m_CommTimeOut = mdlCalibrationStation.g_Setting.TimeOutA

            Cmd = "RO"
            Value = ""
            ' Sends RO in write mode with no payload. An ACK at index 10 returns 0, and any other
            ' reply returns 9.
            RTN = MakeCmdStrAndSendCmdStr(Cmd, "W", "", ChrW(4), Value, "01")
            If RTN <> mcComStat.NORMAL Then
                Return RTN
            End If

            If Value.Substring(10, 1) = chrACK Then
                Return 0
            End If

            Return 9
        Catch ex As Exception
            Return -9
        End Try

    End Function

End Class
