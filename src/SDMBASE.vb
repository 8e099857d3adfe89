' Talks to an SDM-BASE cradle over either a serial port or a TCP socket on port 1024, and holds
' the settings read from it. The Integer constructor sets IPuse and reads settings. The String
' constructor passes the port name, 921600 baud and even parity to the base, waits for the display
' to accept, lights two LEDs orange, reads settings and starts a background polling thread. Every
' command goes through MakeCmdStrAndSendCmdStr, which frames and checksums it, sends it through
' SendCommand or SendCommandTCP according to IPuse, checks the reply's echo, checksum and status,
' and retries up to g_Setting.MaxRetry times. SendCommandTCP opens the shared Socket on first use
' from IPaddress, which may be in dotted or comma form; Cmd2Ip and Ip2Cmd convert between the two.
Partial Public Class SDMBASE
    Inherits BaseCradle

    ''' <summary>
    ''' Created on demand by SendCommandTCP through SocketOpen and shared by every later TCP
    ''' command; set back to Nothing when a connect throws or SocketClose runs.
    ''' </summary>
    Private Socket As System.Net.Sockets.Socket = Nothing
    ''' <summary>
    ''' TCP port SocketOpen connects to, whatever address IPaddress holds.
    ''' </summary>
    Private Const LANPORT As Integer = 1024

    '***********************PC2変数定義***********************
    Protected Const m_BaudRate As Integer = 921600
    Protected Const m_Parity As String = "EVEN"

    '2017/02/28 ﾒﾝﾃﾅﾝｽﾓｰﾄﾞ 増強
    Private m_IPuse As Boolean

    '2017/04/26 Add
    Protected m_PumpVoltage(3) As Integer

    '***********************日時*****************************
    Protected m_DateTime As System.DateTime

    Protected m_KeyStatus As Integer
    Protected m_FlowZero As Integer
    Protected m_FlowBase As Integer

    Friend m_TD As String
    Private m_solenoidSts As st_solenoidSTS
    Friend m_DoWorkArgs As System.ComponentModel.DoWorkEventArgs
    '***********************自動動作機能設定******************
    '自動動作機能 バンプスケジュール設定
    Protected m_AutoType As Integer                                 '自動設定機能･･･0:OFF/1:ON
    Protected m_AutoTime As BaseCommunication.StructureCommandResponse29      '月火水木金土日(0～6)/1:有効/0:無効
    Protected m_AutoWeekly As String

    '自動バンプテスト連動機能設定
    Protected m_BumpTestAirTime1 As Integer
    Protected m_BumpTestGasTime As Integer
    Protected m_BumpTestAirTime2 As Integer
    Protected m_BumpTestThreshold As Integer
    Protected m_BumpTestFail2Cal As Integer
    Protected m_CheckAlarmAfterBumpTest As Integer
    Protected m_FastBump As Integer
    Protected m_AutoBumpPastDue As Integer                          'バンプ自動実行機能･･･0:ON/1:OFF
    Protected m_AutoBump As Integer                                 '自動実行機能･･･0:ON/1:OFF

    '自動ダウンロード機能設定
    Protected m_DownloadCycle As Integer
    Protected m_AutoDownload As Integer
    Friend m_AdsorbedGas(29) As DockingE2.General.mdlCalibrationStation.CorrectType

    '自動パワーオフ
    Protected m_AutoPowerOffTime As Integer
    Protected m_PassPowerOffTime As Integer
    Protected m_ManualDownload As Boolean

    '2017/02/28 Password追加
    Protected m_PasswordOnOff As Integer
    Protected m_Password As String = ""

    '//自動校正機能設定
    Protected m_CalibrationAirTime1 As Integer
    Protected m_AutoCalibration As Integer
    Protected m_CalibrationGasTime As Integer
    Protected m_CalibrationAirTime2 As Integer
    Protected m_CheckAlarmAfterCalibration As Integer
    Protected m_ManualCal As Integer
    Protected m_AutoCalPastDue As Integer                         '自動校正実行機能･･･0:ON/1:OFF
    Protected m_CO2ZeroType As Integer                            'O2ZERO / CO2ZERO機能設定

    '2017/02/28 IPアドレス設定追加
    '***********************IPアドレス設定機能設定***************
    Protected m_IPaddress As String
    Protected m_Subnetmusk As String
    Protected m_DefaultGateway As String
    Protected m_DHCP As Integer                                 '自動実行機能･･･0:ON/1:OFF
    Protected m_MACaddress As String
    Friend m_MailFromTo As BaseCommunication.StructureCommandResponse52
    Friend m_MailSetting As BaseCommunication.StructureCommandResponse51

    '//時刻同期用
    Friend m_NetTimeSetting As BaseCommunication.StructureCommandResponse50

    ''' <summary>
    ''' Twelve cylinder entries, indices 0 to 11, the same count as the AD channels sized in the
    ''' constructors; the Backup array has the same shape.
    ''' </summary>
    Friend m_Cylinder(11) As StructureCylinder
    Friend m_CylinderBackup(11) As StructureCylinder

    ''' <summary>
    ''' Twelve rows of six gas entries each, indices (0 to 11, 0 to 5), mirrored by
    ''' m_CylinderGasBackup.
    ''' </summary>
    Friend m_CylinderGas(11, 5) As strCylinderGas
    Friend m_CylinderGasBackup(11, 5) As strCylinderGas

    Friend m_Language As Integer                    '//DISPLAY LANGUAGE
    Friend m_EnableChinese As Boolean
    Friend m_TimeAdjustFunc As Boolean

    Friend m_contrast As Integer                                    'ディスプレイコントラスト

    Friend m_Inlet(3) As Integer
    Friend m_InletBackup(3) As Integer

    Friend m_notice As IWnotice

    Dim m_cz As CZdata
    Dim m_czMode As Boolean
    Dim m_LZ(11) As Byte                            'クレードルにゼロガスの有無
    Dim m_UW As Integer                             'クレードルにゼロガスを流した時の間隔

    Private mOrder(11) As StructureOrder
    Private mOrderCnt As Integer

#Region "CradleInstance"
    ''' <summary>
    ''' LAN constructor: pt is not read, and IPuse is set True before any command, so every read
    ''' below goes over TCP and opens the socket on the first send. Unlike New(String) it lights no
    ''' LEDs, does not count into m_CradlesCreated and starts no polling thread.
    ''' </summary>
    Public Sub New(ByVal pt As Integer)
        MyBase.New()
        m_Model = "SDM-BASE"

        Threading.Thread.Sleep(50)
        m_IPuse = True
        g_AppLog.WriteLine(DockingE2.General.AppLog.EnumLogMode.RELEASE, "★Cradle LAN Connect")

        '*********************Cradleオープン処理*****************************************

        '//読み込みに時間が掛かるため
        DeviceConnectionConfirmRead()

        ' ReDim gives 12 channel slots, indices 0 to 11.
        ReDim m_ADValue.Read.Ch(11)                     'AD値読み込み用変数初期化

        ' Both settings reads follow DeviceConnectionConfirmRead and precede DateTimeWrite, the
        ' same order as in the serial constructor.
        ReadCradle()                                    '設定値読み込み
        ReadCradle2()

        DateTimeWrite(Now)

        ReDim m_cz.Gas(11)

    End Sub

    ''' <summary>
    ''' Serial constructor: pt is the port name handed to the base; IPuse is False, so every command
    ''' here goes through SendCommand.
    ''' </summary>
    Public Sub New(ByVal pt As String)
        MyBase.New(pt, m_BaudRate, m_Parity)

        m_Model = "SDM-BASE"
        m_IPuse = False
        g_AppLog.WriteLine(DockingE2.General.AppLog.EnumLogMode.RELEASE, "★Cradle " & pt & " Connect")

        '//読み込みに時間が掛かるため
        DeviceConnectionConfirmRead()
        ' This loops until the display accepts the open request, at most MaxRetry times; a
        ' cradle that never accepts is opened without it. DoEvents keeps the window responsive
        ' meanwhile.
        Dim RetCnt As Integer = 0
        Do
            System.Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(50)
            PCDisp(False)                                   'LCDオープン要求
            Threading.Thread.Sleep(20)
            If PCDisp(True) = ERR_SUCCEED Then
                g_AppLog.WriteLine(DockingE2.General.AppLog.EnumLogMode.RELEASE, "PCDisp " & m_PCDisp)
                Exit Do
            End If
            RetCnt = RetCnt + 1
        Loop Until RetCnt >= g_Setting.MaxRetry

        ReDim m_ADValue.Read.Ch(11)                     'AD値読み込み用変数初期化

        ReDim m_cz.Gas(11)

        ' Both LEDs are set orange after the display request and before the settings reads.
        CradleLEDWrite(DockingE2.BaseCradle.EnumLED.ORANGE, DockingE2.BaseCradle.EnumLEDPosition.CAL)
        CradleLEDWrite(DockingE2.BaseCradle.EnumLED.ORANGE, DockingE2.BaseCradle.EnumLEDPosition.BUMP)

        ReadCradle()                                    '設定値読み込み
        ReadCradle2()
        DateTimeWrite(Now)

        ' Only the serial constructor counts into m_CradlesCreated.
        m_CradlesCreated += 1

        '*************************************************************************
        'クレードルアクセス用スレッドを起動
        '　処理項目　① Endコマンド発信後アンサー要求を繰り返す
        '　　　　　　② 液晶モジュール開放要求（ランプ表示）
        '　　　　　　③ 温度&AD（DO, lamp, key, etc）定常要求
        '*************************************************************************
        EnablePolling = True
        ' IsBackground lets the process exit without this thread ending first; the name carries
        ' m_Address so threads of several cradles can be told apart.
        m_PollingThread = New Threading.Thread(AddressOf Polling)
        m_PollingThread.IsBackground = True
        m_PollingThread.Name = "Polling" & m_Address
        m_PollingThread.Start()

    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Selects the transport MakeCmdStrAndSendCmdStr uses on each attempt; the setter only assigns,
    ''' so changing it switches later commands without opening or closing anything.
    ''' </summary>
    Public Property IPuse() As Boolean
        Get
            Return m_IPuse
        End Get
        Set(ByVal Value As Boolean)
            m_IPuse = Value
        End Set
    End Property

#End Region

#Region "PrivateFunction"
    ''' <summary>
    ''' The sum covers everything from the start up to and including the first ETX, because InStr's
    ''' 1-based position is used here as a length; this matches how MakeCmdStrAndSendCmdStr sums its
    ''' frame through ETX. The received sum is the two characters before the last, so a reply must
    ''' end with two sum characters and one terminator character.
    ''' </summary>
    Private Function CheckSum(ByVal cmdStr As String) As Boolean

        Dim summedText As String = cmdStr.Substring(0, InStr(cmdStr, ETX))
        Dim receivedSum As String = cmdStr.Substring(cmdStr.Length - 3, 2)

        If CalculateSum(summedText) = receivedSum Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region "Send Command"
    ''' <summary>
    ''' Sends one command and returns the final status code, with retStr holding the last reply.
    ''' Each attempt sends, then downgrades success step by step: too short or wrong echo gives
    ''' ERR_HEADER, a bad checksum ERR_CHECKSUM, a &amp;H15 status ERR_RESPONSE, a &amp;H1A status
    ''' ERR_FORMAT. Only ERR_SUCCEED and ERR_FORMAT end the loop early; otherwise it runs until the
    ''' attempt limit and returns the last code.
    ''' </summary>
    Private Function MakeCmdStrAndSendCmdStr(ByVal cmd As String, ByVal subcmd As String, ByVal data As String, ByVal endStr As String,
                                             ByRef retStr As String, Optional ByVal chnl As String = "01") As Integer
        'コマンド生成

        Dim cmdStr As String
        Dim RetCnt As Integer
        Dim ret As Integer
        Dim errMsg As String
        Dim dst As String = "00"
        Dim errCode As Integer

        ' Frame: STX, destination 00, channel, cmd, comma, subcmd, comma, data, ETX, the sum of
        ' all that, then endStr. For cmd PC, subcmd E, data 1 and channel 01, the text between STX
        ' and ETX is 0001PC,E,1.
        cmdStr = STX & dst & chnl & cmd & "," & subcmd & "," & data & ETX
        cmdStr = cmdStr & CalculateSum(cmdStr) & endStr

        ' RetCnt counts attempts from 1 and the limit is checked before each send, so at most
        ' MaxRetry sends are made.
        RetCnt = 1
        While True
            If RetCnt > g_Setting.MaxRetry Then
                errMsg = "Command " & cmd & " "
                ' The message names only the error of the last attempt.
                Select Case errCode
                    Case ERR_TIMEOUT
                        errMsg = errMsg & "Timeout error"
                    Case ERR_CHECKSUM
                        errMsg = errMsg & "Check sum error"
                    Case ERR_RESPONSE
                        errMsg = errMsg & "Response error"
                    Case ERR_HEADER
                        errMsg = errMsg & "Header error"
                    Case Else
                        errMsg = errMsg & "COM error"
                End Select
                g_AppLog.WriteLine(DockingE2.General.AppLog.EnumLogMode.RELEASE, errMsg)

                ret = errCode
                Exit While
            End If

            If RetCnt > 1 Then
                ' Retries are listed in the main form's log with their attempt number; these UI
                ' updates, like the port signal around the send, are skipped while m_EnablePrepare
                ' is True.
                If m_EnablePrepare = False Then g_MainForm.WriteLogList(2, "#" & CommPort & " [ " & cmd & " " & subcmd & " (" & RetCnt & ") ]")
            End If
            If m_EnablePrepare = False Then g_MainForm.SetPortSignal = True
            retStr = ""                                                                             'retStr初期化
            If m_IPuse = False Then
                errCode = SendCommand(cmdStr, retStr)                                                   'コマンド送信
            Else
                errCode = SendCommandTCP(cmdStr, retStr)                                                   'コマンド送信
                '2017/03/16 IP送信
            End If
            If m_EnablePrepare = False Then g_MainForm.SetPortSignal = False

            ' Timeouts are logged on each attempt as well as in the summary line and the final
            ' message.
            If errCode = ERR_TIMEOUT Then
                errMsg = "Command " & cmd & " Timeout error"
                g_AppLog.WriteLine(DockingE2.General.AppLog.EnumLogMode.RELEASE, errMsg)
            End If

            If errCode = ERR_SUCCEED Then
                ' Replies under 10 characters become header errors before any fixed-position read.
                If retStr.Length < 10 Then
                    errCode = ERR_HEADER
                Else
                    If retStr.Substring(0, 1) <> STX Then
                        errCode = ERR_HEADER
                    End If
                    ' The first 8 characters must echo the command: STX, destination, channel and
                    ' three characters from cmd on, which for cmd PC is PC and the comma. A reply
                    ' for another command or channel fails here.
                    If retStr.Substring(0, 8) <> cmdStr.Substring(0, 8) Then
                        errCode = ERR_HEADER
                    End If
                End If
            End If

            If errCode = ERR_SUCCEED Then
                '2017/02/28 Password機能対応
                'check sum 
                If CheckSum(retStr) = False Then
                    errCode = ERR_CHECKSUM
                End If
            End If

            If errCode = ERR_SUCCEED Then
                ' With a two-letter cmd and one-letter subcmd, index 10 is the first data
                ' character. &H15 there is a response error, except for command PC with a
                ' subcommand starting with E, where it still counts as success.
                If retStr.Substring(10, 1) = ChrW(&H15) Then
                    If cmdStr.Substring(5, 4) <> "PC,E" Then
                        errCode = ERR_RESPONSE
                    End If
                End If

                ' Like success, ERR_FORMAT ends the loop without a retry.
                If retStr.Substring(10, 1) = ChrW(&H1A) Then
                    errCode = ERR_FORMAT
                End If
            End If

            ' Any retried or failed attempt goes to the app log, and also to the form's list
            ' unless m_EnablePrepare is set.
            If RetCnt > 1 Or errCode <> ERR_SUCCEED Then
                If m_EnablePrepare = False Then g_MainForm.WriteLogList(2, "#" & CommPort & " [ " & cmd & " " & subcmd & " (" & RetCnt & ") -> " & errCode & " ]")
                g_AppLog.WriteLine(DockingE2.General.AppLog.EnumLogMode.RELEASE, "#" & CommPort & " [ " & cmd & " " & subcmd & " (" & RetCnt & ") -> " & errCode & " ]")
            End If

            If errCode = ERR_SUCCEED Or errCode = ERR_FORMAT Then
                ret = errCode
                Exit While
            End If
            '2017/02/28 Filter処理の際リトライしてしまう問題で追加
            If errCode < 0 AndAlso errCode <> ERR_TIMEOUT And errCode <> ERR_RESPONSE And errCode <> ERR_HEADER Then
                cmdStr = STX & dst & chnl & cmd & "," & subcmd & "," & ChrW(&H15) & ETX
                cmdStr = cmdStr & CalculateSum(cmdStr) & endStr
            Else
                cmdStr = STX & dst & chnl & cmd & "," & subcmd & "," & data & ETX
                cmdStr = cmdStr & CalculateSum(cmdStr) & endStr
            End If

            RetCnt = RetCnt + 1
        End While

        Return ret
    End Function
#End Region

#Region "LAN"
    ''' <summary>
    ''' Accepts IPaddress in comma or dotted form; CInt on each of the first four parts drops zero
    ''' padding, so 001,002,003,004 becomes 1.2.3.4. Fewer than four parts or a non-numeric part
    ''' throws before the Try; SendCommandTCP catches that and returns -9.
    ''' </summary>
    Friend Sub SocketOpen()
        Dim ipAddr As System.Net.IPAddress
        Dim ipParts() As String
        Dim endPoint As System.Net.IPEndPoint
        Dim ipStr As String

        If InStr(IPaddress, ",") <> 0 Then
            ipParts = Split(IPaddress, ",")
        Else
            ipParts = Split(IPaddress, ".")
        End If
        ipStr = CStr(CInt(ipParts(0))) & "." & CStr(CInt(ipParts(1))) & "." & CStr(CInt(ipParts(2))) & "." & CStr(CInt(ipParts(3)))
        ipAddr = System.Net.IPAddress.Parse(ipStr)
        endPoint = New System.Net.IPEndPoint(ipAddr, LANPORT)
        Try
            ' Any exception from creating or connecting is logged by its category, the socket is
            ' closed and Socket is left Nothing, so the next SendCommandTCP tries again.
            Socket = New System.Net.Sockets.Socket(endPoint.AddressFamily, System.Net.Sockets.SocketType.Stream, System.Net.Sockets.ProtocolType.Tcp)
            Socket.Connect(endPoint)
            If Not Socket.Connected Then
                g_AppLog.WriteLine(DockingE2.General.AppLog.EnumLogMode.RELEASE, "ReOpen failed. " & ipStr)
            Else
                g_AppLog.WriteLine(DockingE2.General.AppLog.EnumLogMode.RELEASE, "ReOpen pass. " & ipStr)
            End If
        Catch ex As UnauthorizedAccessException
            g_AppLog.WriteLine(DockingE2.General.AppLog.EnumLogMode.RELEASE, "ReOpen fail A" & ipStr)
            If Socket IsNot Nothing Then Socket.Close()
            Socket = Nothing
        Catch ex As Exception
            g_AppLog.WriteLine(DockingE2.General.AppLog.EnumLogMode.RELEASE, "ReOpen fail B " & ipStr)
            If Socket IsNot Nothing Then Socket.Close()
            Socket = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' After this, the next SendCommandTCP reconnects because Socket is Nothing.
    ''' </summary>
    Friend Sub SocketClose()
        Socket.Close()
        Socket = Nothing
    End Sub

    ''' <summary>
    ''' Sends one frame as ASCII on the shared socket and gathers the reply into retStr. Returns -9
    ''' when no socket can be opened, when receiving throws, or when debug logging of the reply
    ''' fails; otherwise it returns 0, even if the time limit ran out before a terminator arrived.
    ''' </summary>
    Friend Function SendCommandTCP(ByVal cmdStr As String, ByRef retStr As String) As Integer
        Dim sendTime As Date
        Dim buffer() As Byte
        Dim noTerminator As Boolean
        Dim timeLimit As Date
        Dim ipParts() As String
        Dim ipStr As String
        Dim logPath As String
        Dim fs As System.IO.FileStream
        Dim sw As System.IO.StreamWriter
        Dim recvStr As String
        Dim recvLen As Integer
        Dim recvTime As Date

        Try
            ' A failed connect is only logged by SocketOpen, which then leaves Socket as Nothing.
            If Socket Is Nothing Then SocketOpen()
            If Socket Is Nothing Then Return -9
        Catch ex As Exception
            g_AppLog.WriteLine(DockingE2.General.AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
            Return -9
        End Try

        noTerminator = True
        buffer = System.Text.Encoding.ASCII.GetBytes(cmdStr)
        Socket.Send(buffer)
        sendTime = Now
        ' m_CommTimeOut counts here in seconds, and the whole reply must arrive within it,
        ' measured from the send.
        timeLimit = sendTime.AddSeconds(m_CommTimeOut)

        ' In DEBUG log mode each frame is appended to a file per address and day under the log
        ' folder; Format(Now, "s") cut to yyyy-MM-dd with the dashes removed gives the eight-digit
        ' date part.
        If g_AppLog.Mode = DockingE2.General.AppLog.EnumLogMode.DEBUG Then
            Try
                If InStr(IPaddress, ",") <> 0 Then
                    ipParts = Split(IPaddress, ",")
                Else
                    ipParts = Split(IPaddress, ".")
                End If
                ipStr = CStr(CInt(ipParts(0))) & "." & CStr(CInt(ipParts(1))) & "." & CStr(CInt(ipParts(2))) & "." & CStr(CInt(ipParts(3)))
                logPath = StartupDirectory & "\log\SDM-PC3" & ipStr & "Command" & Format(Now, "s").Substring(0, 10).Replace("-", "") & ".log"
                fs = New System.IO.FileStream(logPath, System.IO.FileMode.Append)
                sw = New System.IO.StreamWriter(fs, System.Text.Encoding.Default)
                sw.WriteLine(Format(sendTime, "HH:mm:ss.ff") & " > " & ReplaceEscStr(cmdStr))
                sw.Close()
                sw = Nothing
                fs = Nothing
            Catch ex As Exception
                g_AppLog.WriteLine(DockingE2.General.AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
                ' A logging failure does not stop the reply from being read.
            End Try
        End If

        Try
            ' 1045-byte buffer; longer replies arrive over several reads and are joined into
            ' retStr.
            buffer = New Byte(1044) {}
            recvStr = String.Empty
            retStr = ""
            ' Reads until the reply ends in ETB (&H17) or EOT (&H4), or the time limit passes.
            ' Each read waits only until the limit. Running out of time
            ' still returns 0 with a partial reply, which the caller's length and header checks
            ' then reject.
            Do While Now < timeLimit
                If Right(retStr, 1) = ChrW(&H17) Or Right(retStr, 1) = ChrW(&H4) Then
                    noTerminator = False
                    Exit Do
                End If
                Threading.Thread.Sleep(10)
                ' Poll takes microseconds, so the remaining milliseconds are multiplied by 1000
                ' and clamped at zero once the limit has passed. A False result means nothing
                ' arrived in time and ends the wait.
                If Not Socket.Poll(CInt(Math.Max(0, (timeLimit - Now).TotalMilliseconds) * 1000), System.Net.Sockets.SelectMode.SelectRead) Then Exit Do
                recvLen = Socket.Receive(buffer, buffer.Length, System.Net.Sockets.SocketFlags.None)
                Debug.Print(CStr(recvLen))
                recvStr = System.Text.Encoding.ASCII.GetString(buffer, 0, recvLen)
                Debug.Print(recvStr)
                retStr = retStr & recvStr
            Loop
        Catch ex As Exception
            g_AppLog.WriteLine(DockingE2.General.AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
            Return -9
        End Try

        If g_AppLog.Mode = DockingE2.General.AppLog.EnumLogMode.DEBUG Then
            Try
                recvTime = Now
                If InStr(IPaddress, ",") <> 0 Then
                    ipParts = Split(IPaddress, ",")
                Else
                    ipParts = Split(IPaddress, ".")
                End If
                ipStr = CStr(CInt(ipParts(0))) & "." & CStr(CInt(ipParts(1))) & "." & CStr(CInt(ipParts(2))) & "." & CStr(CInt(ipParts(3)))
                logPath = StartupDirectory & "\log\SDM-PC3" & ipStr & "Command" & Format(Now, "s").Substring(0, 10).Replace("-", "") & ".log"
                fs = New System.IO.FileStream(logPath, System.IO.FileMode.Append)
                sw = New System.IO.StreamWriter(fs, System.Text.Encoding.Default)
                ' << marks a reply that had no terminator when reading stopped and < marks a
                ' complete one; sent frames use >.
                If noTerminator Then
                    sw.WriteLine(Format(recvTime, "HH:mm:ss.ff") & " << " & ReplaceEscStr(retStr))
                Else
                    sw.WriteLine(Format(recvTime, "HH:mm:ss.ff") & " < " & ReplaceEscStr(retStr))
                End If
                sw.Close()
                sw = Nothing
                fs = Nothing
            Catch ex As Exception
                g_AppLog.WriteLine(DockingE2.General.AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
                Return -9
            End Try
        End If

        Return 0
    End Function
#End Region

#Region "String conversion"
    Private Function Cmd2Ip(ByVal data As String) As String

        Dim retStr As String = ""
        Try
            Dim temp As Array = Split(data, ",")
            retStr = CStr(Val(temp(0))) & "." & CStr(Val(temp(1))) & "." & CStr(Val(temp(2))) & "." & CStr(Val(temp(3)))
        Catch ex As Exception
            g_AppLog.WriteLine(DockingE2.General.AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
        End Try
        Return retStr
    End Function

    Private Function Ip2Cmd(ByVal data As String) As String
        Dim retStr As String = ""
        Try

            Dim temp As Array = Split(data, ".")
            retStr = CStr(temp(0)).PadLeft(3, "0"c) & "," &
                   CStr(temp(1)).PadLeft(3, "0"c) & "," &
                   CStr(temp(2)).PadLeft(3, "0"c) & "," &
                   CStr(temp(3)).PadLeft(3, "0"c)
        Catch ex As Exception
            g_AppLog.WriteLine(DockingE2.General.AppLog.EnumLogMode.RELEASE, ex.Message & ControlChars.NewLine & ex.StackTrace)
        End Try
        Return retStr

    End Function

#End Region
End Class
