''' <summary>
''' Holders for parsed replies. Each StructureCommandResponseN is the shape one group of commands
''' is read into (Read) or written from (Write); per-sensor or per-channel values are arrays the
''' owning class sizes with ReDim.
''' </summary>
Partial Public MustInherit Class BaseCommunication

    ''' <summary>Zero / span calibration: values read, per-sensor OK flags written.</summary>
    Public Structure StructureCommandResponse1
        Public Structure RW
            Public SensorIsOK() As Integer
            Public SensorValue() As Single
        End Structure
        Public Read As RW
        Public Write As RW
        Public SDMsno() As String
    End Structure

    ''' <summary>Alarm points and other per-sensor values.</summary>
    Public Structure StructureCommandResponse2
        Public Structure RW
            Public SensorValue() As Single
        End Structure
        Public Read As RW
        Public Write As RW
    End Structure

    ''' <summary>Text read and written (serial numbers, whole replies).</summary>
    Public Structure StructureCommandResponse3
        Public Read As String
        Public Write As String
    End Structure

    ''' <summary>A small setting (on/off, index, LED state).</summary>
    Public Structure StructureCommandResponse4
        Public Read As Integer
    End Structure

    ''' <summary>Lower and upper limit per sensor.</summary>
    Public Structure StructureCommandResponse5
        Public Structure RW
            Public SensorValue() As Single
        End Structure
        Public Under As RW
        Public Upper As RW
    End Structure

    ''' <summary>Date and time.</summary>
    Public Structure StructureCommandResponse6
        Public Read As Date
        Public Write As Date
    End Structure

    ''' <summary>Per-sensor flags, as read and as kept.</summary>
    Public Structure StructureCommandResponse7
        Public Structure RW
            Public Sensor() As Integer
        End Structure
        Public Read As RW
        Public keep As RW
    End Structure

    ''' <summary>Per-sensor values read (gas now, CAT alarm).</summary>
    Public Structure StructureCommandResponse8
        Public Structure RW
            Public SensorValue() As Single
        End Structure
        Public Read As RW
    End Structure

    ''' <summary>Text read.</summary>
    Public Structure StructureCommandResponse9
        Public Read As String
    End Structure

    ''' <summary>A/D value per channel, hex text.</summary>
    Public Structure StructureCommandResponse10
        Public Structure RW
            Public Ch() As String
        End Structure
        Public Read As RW
    End Structure

    ''' <summary>An action requested and its completion.</summary>
    Public Structure StructureCommandResponse11
        Public Write As Boolean
        Public Complete As Boolean
    End Structure

    ''' <summary>Pressure offset; the reply text as read.</summary>
    Public Structure StructureCommandResponse12
        Public Read As String
    End Structure

    ''' <summary>All gas data, per sensor.</summary>
    Public Structure StructureCommandResponse15
        Public Structure RW
            Public GasName() As String
            Public GasName3() As String
            Public Unit() As String
            Public FullScale() As Single
            Public Digit() As Single
            Public Type() As Integer
            Public Wrange() As String
        End Structure
        Public Read As RW
    End Structure

    ''' <summary>Completion check result.</summary>
    Public Structure StructureCommandResponse18
        Public Complete As Boolean
        Public Ret As Integer
    End Structure

    ''' <summary>Last calibration / bump per sensor: date, value before and after.</summary>
    Public Structure StructureCommandResponse19
        Public Structure RW
            Public CalDate() As Date
            Public Before() As Single
            Public After() As Single
        End Structure
        Public Read As RW
    End Structure

    ''' <summary>Flow volume and flow threshold (compared numerically).</summary>
    Public Structure StructureCommandResponse21
        Public Read As Integer
        Public OptRead As Integer
    End Structure

    ''' <summary>Decimal point per sensor.</summary>
    Public Structure StructureCommandResponse22
        Public Structure RW
            Public Point() As Integer
        End Structure
        Public Read As RW
    End Structure

    ''' <summary>Station ID list.</summary>
    Public Structure StructureCommandResponse23
        Public Structure RW
            Public List() As String
        End Structure
        Public Read As RW
    End Structure

    ''' <summary>Station / user; the reply text as read.</summary>
    Public Structure StructureCommandResponse24
        Public Read As String
    End Structure

    ''' <summary>User ID list.</summary>
    Public Structure StructureCommandResponse25
        Public Structure RW
            Public List() As String
        End Structure
        Public Read As RW
    End Structure

    ''' <summary>Sensor type per sensor.</summary>
    Public Structure StructureCommandResponse26
        Public Structure RW
            Public Type() As Integer
        End Structure
        Public Read As RW
    End Structure

    ''' <summary>Numeric value per sensor (full scale, digit, ratio).</summary>
    Public Structure StructureCommandResponse27
        Public Structure RW
            Public Data() As Single
        End Structure
        Public Read As RW
    End Structure

    ''' <summary>Text per sensor (name, unit, long name).</summary>
    Public Structure StructureCommandResponse28
        Public Structure RW
            Public Data() As String
        End Structure
        Public Read As RW
    End Structure

    ''' <summary>Up to three numeric settings of one command.</summary>
    Public Structure StructureCommandResponse29
        Public Data1 As Integer
        Public Data2 As Integer
        Public Data3 As Integer
    End Structure

    ''' <summary>Numeric setting per sensor.</summary>
    Public Structure StructureCommandResponse31
        Public Data() As Integer
    End Structure

    ''' <summary>IR auto range; the reply text as read.</summary>
    Public Structure StructureCommandResponse32
        Public Read As String
    End Structure

    ''' <summary>Logger pointer; the reply text as read.</summary>
    Public Structure StructureCommandResponse33
        Public Read As String
    End Structure

    ''' <summary>Conversion table; the reply text as read.</summary>
    Public Structure StructureCommandResponse34
        Public Read As String
    End Structure

    ''' <summary>Conversion info; the reply text as read.</summary>
    Public Structure StructureCommandResponse35
        Public Read As String
    End Structure

    ''' <summary>PID table; the reply text as read.</summary>
    Public Structure StructureCommandResponse36
        Public Read As String
    End Structure

    ''' <summary>Station charge state (JB,R): state digit, previous state, seconds left.</summary>
    Public Structure StructureCommandResponse37
        Public Enum enumStat
            Off = 0
            NoConnection = 1
            Charge = 2
            ChargeOk = 3
            Fail = 4
        End Enum
        Public State As Integer
        Public LastState As Integer
        Public Sec As Integer
    End Structure

    ''' <summary>Bump conditions.</summary>
    Public Structure StructureCommandResponse40
        Public BumpTime As Integer
        Public threshold As Integer
        Public BumpFailCal As Integer
        Public BumpFailCalTime As Integer
    End Structure

    ''' <summary>Bump result per sensor.</summary>
    Public Structure StructureCommandResponse41
        Public Structure RW
            Public judge() As Integer
            Public result() As Single
            Public test() As Single
            Public execDate() As Date
        End Structure
        Public Read As RW
    End Structure

    ''' <summary>Station A/D value per channel.</summary>
    Public Structure StructureCommandResponse42
        Public Structure RW
            Public Ch() As UInteger
        End Structure
        Public Read As RW
    End Structure

    ''' <summary>Network time setting of the station.</summary>
    Public Structure StructureCommandResponse50
        Public Enabled As Boolean
        Public ServerIP As String
        Public TimeZone As String
        Public hour As Integer
        Public min As Integer
    End Structure

    ''' <summary>Mail setting of the station.</summary>
    Public Structure StructureCommandResponse51
        Public SendMail As Boolean
        Public OnlyFail As Boolean
        Public ServerIP As String
        Public TimeZone As String
    End Structure

    ''' <summary>Mail sender and recipient.</summary>
    Public Structure StructureCommandResponse52
        Public SendFrom As String
        Public SendTo As String
    End Structure

    ''' <summary>One byte of reply.</summary>
    Public Structure ResponseByte
        Public R As Byte
    End Structure

    ''' <summary>One byte per channel.</summary>
    Public Structure ResponseByteChCmd
        Public Structure RT
            Public Ch() As Byte
        End Structure
        Public R As RT
    End Structure

    ''' <summary>One byte per channel.</summary>
    Public Structure ByteCh
        Public Ch() As Byte
    End Structure

    ''' <summary>A display value: the raw text, its range characters and the number.</summary>
    Public Structure Range_DispData
        Public Data As String
        Public RangeStr As String
        Public Value As Single
    End Structure

    ''' <summary>Last span / bump per channel: date, value before and after.</summary>
    Public Structure ResponseSBO
        Public Structure ChData
            Public Dates As Date
            Public Before As Range_DispData
            Public After As Range_DispData
        End Structure
        Public Structure RT
            Public Ch() As ChData
        End Structure
        Public R As RT
    End Structure

End Class
