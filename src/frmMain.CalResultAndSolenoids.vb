' Reads the calibration and bump results back from every device in the cradles, stores them
' through each device's database methods, marks failed devices and unused gas rows, and drives the
' solenoid indicators and a timed settling wait. getCalResult first flags which devices answer
' Did, then for each one waits for its flash-memory read thread before copying and saving its
' results. setProcErrorLog relies on the dev.err values set during a run to move devices into
' error states and to switch off gas rows that no healthy device still needs. Solenoid indicator
' changes are routed through SolenoidSignal so that they run on the form's UI thread.
Imports System.IO.Ports
Imports System.Threading
Imports System.Data.OleDb
Imports System.Net.Sockets

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "メンバー変数"
#End Region

#Region "関数"

    '検定日時、結果
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining Or System.Runtime.CompilerServices.MethodImplOptions.NoOptimization)>
    Private Sub getCalResult(ByVal calDatePc As Date, ByVal logOleDB As General.OleDbCon)
        Dim i As Integer
        Dim dev As BaseDevice
        Dim stcNow As BaseCommunication.StructureCommandResponse19
        Dim stcLast As BaseCommunication.StructureCommandResponse19
        Dim devCnt As Integer = 0
        Dim flashDate As String = ""

        devCnt = 0
        For Each cra As BaseCradle In mdlCalibrationStation.g_Cradles
            dev = cra.Device
            If dev Is Nothing = False Then
                Try
                    If dev.Did = True Then
                        ' booleanTmp records, per device, whether Did returned True on this pass;
                        ' the second loop calls Did again rather than reading this flag.
                        dev.booleanTmp = True
                        devCnt = devCnt + 1
                    Else
                        dev.booleanTmp = False
                    End If
                Catch ex As Exception
                    ' Errors raised with code vbObjectError + 513 have already set dev.err, so
                    ' only other exceptions are recorded as DeviceNotResponding.
                    If Err.Number <> vbObjectError + 513 Then
                        dev.err = BaseDevice.Errors.DeviceNotResponding
                        dev.ErrDescription = "7567:getCalResult() " + ex.Message
                        g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
                    End If
                End Try
            End If
        Next

        For Each cra As BaseCradle In mdlCalibrationStation.g_Cradles
            dev = cra.Device
            If dev Is Nothing = False Then
                Try
                    If dev.Did = True Then
                        cra.TemperHumidRead()
                        ' Polls once a second until the device's flash read thread has ended, so
                        ' LastCalibration and LastBump are read only after it finishes; DoEvents
                        ' keeps the form responsive while it waits.
                        While Not dev.threadFlashMemoryPartRead Is Nothing AndAlso dev.threadFlashMemoryPartRead.IsAlive = True
                            Thread.Sleep(1000)
                            System.Windows.Forms.Application.DoEvents()
                        End While

                        With stcLast.Read
                            ' The arrays are resized for each device because SensorCmdCount can
                            ' differ between devices; a count of 4 gives indexes 0 to 3.
                            ReDim .Before(dev.SensorCmdCount - 1)
                            ReDim .After(dev.SensorCmdCount - 1)
                            ReDim .CalDate(dev.SensorCmdCount - 1)
                        End With

                        ' i runs from 1 so that i - 1 walks the 0-based sensor arrays.
                        For i = 1 To dev.SensorCmdCount
                            stcLast.Read.CalDate(i - 1) = dev.LastCalibration.Read.CalDate(i - 1)
                            stcLast.Read.Before(i - 1) = dev.LastCalibration.Read.Before(i - 1)
                            stcLast.Read.After(i - 1) = dev.LastCalibration.Read.After(i - 1)
                        Next
                        ' A nonzero LastCalibrationRead is treated as a failed flash read: the
                        ' message is logged, dev.err is set, and the raise jumps to the Catch,
                        ' which leaves that error in place and skips saving for this device.
                        If dev.LastCalibrationRead <> 0 Then
                            flashDate = g_ClsAppMessage.GetMessage("Message061")
                            WriteLogList(1, flashDate)
                            dev.err = BaseDevice.Errors.FlashMemoryErrorForLogFile
                            Err.Raise(vbObjectError + 513, , flashDate)
                        End If
                        ' History and port calibration are written only after the read check
                        ' passes.
                        dev.InsertLastCalHist(logOleDB)
                        dev.UpdatePortCal(logOleDB)

                        '検定結果取得
                        With stcNow.Read
                            ReDim .Before(dev.SensorCmdCount - 1)
                            ReDim .After(dev.SensorCmdCount - 1)
                            ReDim .CalDate(dev.SensorCmdCount - 1)
                        End With

                        For i = 1 To dev.SensorCmdCount
                            stcNow.Read.CalDate(i - 1) = dev.LastBump.Read.CalDate(i - 1)
                            stcNow.Read.Before(i - 1) = dev.LastBump.Read.Before(i - 1)
                            stcNow.Read.After(i - 1) = dev.LastBump.Read.After(i - 1)
                        Next

                        ' The same failure handling as the calibration read, applied here to the
                        ' bump read before anything from the bump is saved.
                        If dev.LastBumpRead <> 0 Then
                            flashDate = g_ClsAppMessage.GetMessage("Message061")
                            WriteLogList(1, flashDate)
                            dev.err = BaseDevice.Errors.FlashMemoryErrorForLogFile
                            Err.Raise(vbObjectError + 513, , flashDate)
                        End If

                        ' This is a per-sensor comparison: only sensors whose calibration date
                        ' differs from their bump date are rewritten from the stcNow snapshot
                        ' before UpdatePortBump stores the bump data.
                        For i = 1 To dev.SensorCmdCount
                            If dev.LastCalibration.Read.CalDate(i - 1) <> dev.LastBump.Read.CalDate(i - 1) Then
                                dev.LastBump.Read.CalDate(i - 1) = stcNow.Read.CalDate(i - 1)
                                dev.LastBump.Read.Before(i - 1) = stcNow.Read.Before(i - 1)
                                dev.LastBump.Read.After(i - 1) = stcNow.Read.After(i - 1)
                            End If
                        Next

                        dev.UpdatePortBump(logOleDB)
                    End If
                Catch ex As Exception
                    If Err.Number <> vbObjectError + 513 Then
                        dev.err = BaseDevice.Errors.DeviceNotResponding
                        dev.ErrDescription = "7664:getCalResult() " + ex.Message
                        g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
                    End If
                Finally
                End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns True when no gas row maps the device's sensor sensNo; Mid is 1-based, so a map
    ''' string "0100" with sensNo 2 finds "1" and returns False. An empty table returns True.
    ''' </summary>
    Private Function NotApplicable(ByVal dev As BaseDevice, ByVal sensNo As Integer) As Boolean
        Dim b As Boolean = True
        Dim i As Integer
        For i = 0 To dtbSolenoidAndGas.Rows.Count - 1
            If Mid(dev.CylinderGasMap(i), sensNo, 1) = "1" Then
                b = False
                ' Exit Function leaves the return value at its default, False.
                Exit Function
            End If
        Next
        NotApplicable = b
    End Function

    ' エラーログの設定 ( TRUE:設定した FALSE:設定できなった)
    Private Function setProcErrorLog( _
      ByVal logDate As Date, _
      ByVal sts As BaseDevice.EnumStatus, _
      ByVal logOleDB As General.OleDbCon, _
      ByVal calDatePc As Date, _
      ByVal cylinderCnt As Integer, _
      Optional ByVal sts0 As BaseDevice.EnumStatus = BaseDevice.EnumStatus.Standby) As Integer

        Dim rtn As Boolean = False
        Dim dev As BaseDevice
        Dim rowDetail As DataRow
        Dim napply As Integer
        Dim Flag As Boolean

        Try

            For Each cra As BaseCradle In mdlCalibrationStation.g_Cradles
                dev = cra.Device
                If dev Is Nothing = False Then
                    ' Only devices in the step being checked that have an error are moved to the
                    ' matching error status; a sts other than Calibration, Bump or AlarmCheck
                    ' changes nothing.
                    If dev.Status = sts And dev.err <> BaseDevice.Errors.NoError Then
                        If sts = BaseDevice.EnumStatus.Calibration Then
                            dev.Status = BaseDevice.EnumStatus.CalibrationError
                        ElseIf sts = BaseDevice.EnumStatus.Bump Then
                            dev.Status = BaseDevice.EnumStatus.BumpError
                        ElseIf sts = BaseDevice.EnumStatus.AlarmCheck Then
                            dev.Status = BaseDevice.EnumStatus.AlarmCheckError
                        End If
                    End If
                End If
            Next

            ' Standby is the default for sts0 and means that no second status is accepted, so sts0
            ' becomes the same as sts.
            If sts0 = BaseDevice.EnumStatus.Standby Then sts0 = sts
            napply = 1
            rowDetail = Nothing
            For Each rowDetail In dtbSolenoidAndGas.Rows
                ' napply is the 1-based row number. Rows before cylinderCnt are left as they are.
                If napply >= cylinderCnt Then
                    ' A row that is still in use is kept only if some error-free device in status
                    ' sts or sts0 has a "1" anywhere in its map string for that row; InStr returns
                    ' the position, and any nonzero position counts as True.
                    If rowDetail("Application") > 0 Then
                        Flag = False
                        For Each cra As BaseCradle In mdlCalibrationStation.g_Cradles
                            dev = cra.Device
                            If dev Is Nothing = False Then
                                Try
                                    If (dev.Status = sts Or dev.Status = sts0) And dev.err = BaseDevice.Errors.NoError And InStr(dev.CylinderGasMap(napply - 1), "1") Then
                                        rtn = True
                                        Flag = True
                                    End If
                                Catch ex As Exception
                                End Try
                            End If
                        Next
                        If Flag = False Then
                            rowDetail("Application") = 0
                        End If
                    End If
                End If
                napply = napply + 1
            Next

        Catch ex As Exception
            If Err.Number <> vbObjectError + 513 Then
                g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message + vbCrLf + ex.StackTrace)
            End If
        Finally
        End Try

        ' Returns 0 if at least one row still has a matching healthy device, otherwise -1; a
        ' caught exception returns whatever was found before it.
        If rtn = False Then
            Return -1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Turns the named solenoid indicator green and the other three off. A name outside
    ''' sigSolenoid1 to sigSolenoid4 only sets that one signal.
    ''' </summary>
    Public Sub ExclusiveSolenoid(ByVal Name As String)
        SolenoidSignal(Name, Signal.EnumSignal.GREEN)
        If Name = "sigSolenoid1" Then
            SolenoidSignal("sigSolenoid2", Signal.EnumSignal.OFF)
            SolenoidSignal("sigSolenoid3", Signal.EnumSignal.OFF)
            SolenoidSignal("sigSolenoid4", Signal.EnumSignal.OFF)
        ElseIf Name = "sigSolenoid2" Then
            SolenoidSignal("sigSolenoid1", Signal.EnumSignal.OFF)
            SolenoidSignal("sigSolenoid3", Signal.EnumSignal.OFF)
            SolenoidSignal("sigSolenoid4", Signal.EnumSignal.OFF)
        ElseIf Name = "sigSolenoid3" Then
            SolenoidSignal("sigSolenoid1", Signal.EnumSignal.OFF)
            SolenoidSignal("sigSolenoid2", Signal.EnumSignal.OFF)
            SolenoidSignal("sigSolenoid4", Signal.EnumSignal.OFF)
        ElseIf Name = "sigSolenoid4" Then
            SolenoidSignal("sigSolenoid1", Signal.EnumSignal.OFF)
            SolenoidSignal("sigSolenoid2", Signal.EnumSignal.OFF)
            SolenoidSignal("sigSolenoid3", Signal.EnumSignal.OFF)
        End If
    End Sub

    Private Function SolenoidSignal(ByVal Name As String, ByVal sig As Signal.EnumSignal) As Signal.EnumSignal
        ' Calls from worker threads are marshalled to the UI thread with Invoke. The boxed enum
        ' that comes back is converted with CShort before it is returned.
        If Me.InvokeRequired Then
            Dim d As New DelegateSolenoidSignal(AddressOf SolenoidSignal_)
            Return CShort(Me.Invoke(d, New Object() {Name, sig}))
        Else
            Return SolenoidSignal_(Name, sig)
        End If
    End Function

    Private Function SolenoidSignal_(ByVal Name As String, ByVal sig As Signal.EnumSignal) As Signal.EnumSignal
        ' Finds the Signal control by name in pnlSolenoidSignal, sets its state, and returns the
        ' state it had before.
        Dim ctl As Signal = CType(mdlCalibrationStation.g_ClsOther.GetControlByName(pnlSolenoidSignal.Controls, Name), Signal)
        Dim previous As Signal.EnumSignal = ctl.d
        ctl.d = sig
        Return previous
    End Function

    '指定時間安定するまで待機する
    Public Sub stabirizeWait(ByVal sec As Integer)
        Dim dev As BaseDevice = Nothing
        Dim adValue As Integer
        ' The end time is checked only between full passes over the cradles. Each cradle costs a
        ' one-second sleep, even when it holds no device, so with 3 cradles and sec = 5 the passes
        ' start at 0 and 3 seconds and the wait ends after about 6 seconds.
        Dim endTime As Date = Now.AddSeconds(sec)
        While Now < endTime
            For Each cra As Object In mdlCalibrationStation.g_Cradles
                dev = cra.Device
                If dev Is Nothing = False Then
                    Try
                        ' AD values are read only from devices in Calibration or Bump. The value
                        ' is discarded and read errors are ignored, and the calling thread is
                        ' blocked for the whole wait.
                        If dev.Status = BaseDevice.EnumStatus.Calibration Or dev.Status = BaseDevice.EnumStatus.Bump Then
                            adValue = dev.ADValueRead
                        End If
                    Catch ex As Exception
                    End Try
                End If
                Thread.Sleep(1000)
            Next
        End While
    End Sub


#End Region

End Class
