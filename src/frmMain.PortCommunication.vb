' Identifies the device model on a serial port, adjusts the form layout, and picks solenoid values
' across the global cradle list. isSDM opens the port, sends one framed query through CmdSend and
' turns the reply's comma fields into a model name. Both log through addLog, which writes only in
' debug log mode. getTargetSolenoidMin and SingleUse scan g_Cradles and compare only devices that
' share a standby state.
Option Strict Off
Option Explicit On

Imports DockingE2.General
Imports DockingE2.General.Utils
Imports System.IO.Ports
Imports System.Management

Imports System.Globalization
Imports System.Threading
Imports System.Text
Imports System.Drawing.Drawing2D

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


#Region "Dim"


#End Region

#Region "Communication"

    ''' <summary>
    ''' Returns the model name reported on port pt, or an empty string when the port will not open,
    ''' the reply is short or the name is not recognised.
    ''' </summary>
    Private Function isSDM(ByVal pt As String) As String

        Dim endTime As Date = Now.AddSeconds(1)
        isSDM = ""

        Dim m_SerialPort As clsSerial = Nothing
        Dim Data As String = ""
        Dim tmpData As String = ""
        Try
            m_SerialPort = New clsSerial

            m_SerialPort.PortName = pt
            m_SerialPort.BaudRate = 921600
            m_SerialPort.DataBits = 8
            m_SerialPort.Parity = IO.Ports.Parity.Even
            m_SerialPort.StopBits = IO.Ports.StopBits.One

            ' Opening is retried every 10 ms, with DoEvents keeping the UI responsive, until the
            ' one-second deadline passes.
            Do While True
                m_SerialPort.SerialOpen()
                If m_SerialPort.IsOpen = True Then
                    Exit Do
                End If
                Thread.Sleep(10)
                Application.DoEvents()
                If Now > endTime Then
                    Exit Do
                End If
            Loop

            Call addLog(pt, pt & " " & m_SerialPort.IsOpen)

            ' Exit Try still runs the Finally block, so an open port is always closed there.
            If m_SerialPort.IsOpen = False Then Exit Try

            ' The query is framed by control characters 2, 3 and 4, and CmdSend treats character 4
            ' as the end of the reply.
            Dim defaultCmd As String = ChrW(2) & "0001RC,R," & ChrW(3) & "FB" & ChrW(4)
            Call addLog(pt, pt & " send")
            Call CmdSend(m_SerialPort, defaultCmd, tmpData)
            ' Replies of 15 characters or fewer are ignored, and the last four characters are
            ' dropped before the reply is split on commas.
            If Len(tmpData) > 15 Then
                tmpData = Mid(tmpData, 1, Len(tmpData) - 4)

                Dim devInfo() As String = tmpData.Split(",")
                'FW enable Product Name
                If devInfo.Length = 5 AndAlso devInfo(2) = "SDM-BASE" AndAlso InStr(devInfo(3), "SDM-") <> 0 Then
                    isSDM = devInfo(3)
                Else
                    'fw older
                    If devInfo(2) = "9000Series" OrElse devInfo(2) = "EAGLE3" OrElse devInfo(2) = "GX-6100" Then
                        isSDM = devInfo(2)
                    Else
                        isSDM = ""
                    End If
                End If
            End If
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
        Finally

            If m_SerialPort.IsOpen = True Then
                m_SerialPort.Close()
            End If
            m_SerialPort = Nothing

        End Try
    End Function


    Private Sub CmdSend(ByVal l_Serial As clsSerial, ByVal cmdStr As String, ByRef retStr As String)

        ' retStr stays empty if Write throws or if EnableComCheck is False, because in both cases
        ' the method returns before reading.
        retStr = ""
        Try

            ' Stale bytes are discarded first so earlier traffic does not mix into this reply.
            l_Serial.DiscardOutBuffer()
            l_Serial.DiscardInBuffer()

            l_Serial.Write(cmdStr)


        Catch ex As Exception
            Exit Sub
        End Try

        Call addLog(l_Serial.PortName, "isSDM > " & ReplaceEscStr(cmdStr))

        Dim data As String
        If EnableComCheck = False Then Exit Sub
        Dim exitFor As Boolean = True

        retStr = ""
        Dim CSt As Date = Now
        Dim endTime As Date = CSt.AddSeconds(1)

        ' Polls every 10 ms for up to one second, appending whatever has arrived, and stops once
        ' the accumulated reply ends with character 4.
        While Now < endTime
            If Strings.Right(retStr, 1) = ChrW(4) Then
                exitFor = False
                Exit While
            End If
            Threading.Thread.Sleep(10)

            If l_Serial.BytesToRead > 0 Then
                data = l_Serial.ReadExisting
                retStr &= data
            End If
        End While

        ' A "<<" prefix marks a reply that timed out, and "<" marks one that ended with the
        ' terminator.
        If exitFor Then
            Call addLog(l_Serial.PortName, "<< " & ReplaceEscStr(retStr))
        Else
            Call addLog(l_Serial.PortName, "< " & ReplaceEscStr(retStr))
        End If
    End Sub

    Private Sub addLog(ByVal PortName As String, ByVal logStr As String)
        If g_AppLog.Mode = AppLog.EnumLogMode.DEBUG Then
            Dim fs As System.IO.FileStream
            Try
                ' GetFileName strips any path prefix from the port name. The first ten characters
                ' of the sortable date format, with dashes removed, give a yyyyMMdd stamp, so each
                ' port gets one file per day.
                Dim Path As String = StartupDirectory & "\log\SDM-PC3" & IO.Path.GetFileName(PortName) & "Command" & Format(Now, "s").Substring(0, 10).Replace("-", "") & ".log"

                fs = New System.IO.FileStream(Path, IO.FileMode.Append)
                Dim sr As New System.IO.StreamWriter(fs, System.Text.Encoding.Default)
                sr.WriteLine(Format(Now, "HH:mm:ss.ff") + " | " + ReplaceEscStr(logStr))

                sr.Close()
                sr = Nothing
                fs = Nothing
            Catch ex As Exception
            End Try
        End If
    End Sub
#End Region

#Region "Function"


    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Const leftHeight As Integer = 125
        Const rightHeight As Integer = 115
        ' The fixed heights apply only under UI culture LCID 1041, where lstLog is sized to the
        ' list view width minus the command panel width and 3 pixels.
        If Thread.CurrentThread.CurrentUICulture.CompareInfo.LCID = 1041 Then

            Dim size = New Size
            size.Height = leftHeight
            size.Width = lvwDevice.Width - pnlCommand.Width - 3
            lstLog.Size = size
            size.Height = rightHeight
            size.Width = pnlCommand.Width
            pnlCommand.Size = size
        End If
        btnCancel.Location = btnCalibration.Location
    End Sub


    ''' <summary>
    ''' Counts the '1' characters in the first elemNo positions of GasMap and returns that numbered
    ''' entry of StdStr split on '+'. For example, "1011" with elemNo 3 gives a count of 2, so
    ''' "A+B+C" yields "B". A zero count or too few entries yields "".
    ''' </summary>
    Private Function StdGasElem_junk(ByVal GasMap As String, ByVal StdStr As String, ByVal elemNo As Integer) As String
        Dim StdArray() As String
        Dim GasCnt As Integer = 0
        Dim i As Integer
        For i = 1 To elemNo
            If Mid(GasMap, i, 1) = "1" Then GasCnt = GasCnt + 1
        Next
        StdArray = Split(StdStr, "+")
        If GasCnt > 0 AndAlso GasCnt - 1 < StdArray.Length Then
            Return StdArray(GasCnt - 1)
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Type 0 matches calibration standby and Type 1 matches bump standby. Starting from 3, the
    ''' result takes the SolenoidCount of each matching cradle whose count does not exceed the
    ''' current value and whose flag at SolenoidCount+3 is set. For example, counts of 2 (flag set)
    ''' and 1 (flag clear) give 2.
    ''' </summary>
    Friend Function getTargetSolenoidMin(Type As Integer) As Integer

        Dim SDMSTD As BaseDevice
        Dim ExSol As Integer = 3
        Dim i As Integer
        For i = 0 To g_Cradles.Count - 1
            SDMSTD = g_Cradles(i).Device
            If SDMSTD IsNot Nothing Then
                If (Type = 0 And SDMSTD.Status = BaseDevice.EnumStatus.CalibrationStandby) Or
                   (Type = 1 And SDMSTD.Status = BaseDevice.EnumStatus.BumpStandby) Then
                    If ExSol < g_Cradles(i).SolenoidCount Then
                    Else
                        If CType(g_Cradles(i), SDMBASE)(CType(g_Cradles(i).SolenoidCount + 3, SDMBASE.solenoid_sts)) Then
                            ExSol = g_Cradles(i).SolenoidCount
                        End If
                    End If
                End If
            End If
        Next
        Return ExSol
    End Function

    ''' <summary>
    ''' Returns -1 when no other device with the same status, but a different serial number, has an
    ''' order for CylinderNo.
    ''' </summary>
    Friend Function SingleUse(dev As BaseDevice, CylinderNo As Integer) As Integer
        Dim ordNo As Integer
        Dim SDMSTD As SDMBASE
        Dim i, j As Integer
        Dim d As BaseDevice

        SingleUse = -1
        j = dev.Cradle.SolenoidCount
        For i = 0 To g_Cradles.Count - 1
            SDMSTD = g_Cradles(i)
            d = g_Cradles(i).Device
            If d IsNot Nothing Then
                If dev.SerialNo = d.SerialNo OrElse dev.Status <> d.Status Then
                    Continue For
                End If
                For ordNo = 0 To SDMSTD.OrderCnt - 1
                    If SDMSTD.Order(ordNo).CylinderNo = CylinderNo Then
                        ' When this device's cradle has at least as many solenoids, the other
                        ' order's solenoid is returned. Otherwise 0 is returned and that order's
                        ' entry is zeroed. Later matches overwrite earlier ones.
                        If j >= SDMSTD.SolenoidCount Then
                            SingleUse = SDMSTD.Order(ordNo).GASsolenoid
                        Else
                            SingleUse = 0
                            SDMSTD.GASsolenoid(ordNo) = 0
                        End If
                    End If
                Next
            End If
        Next
    End Function

#End Region

End Class
