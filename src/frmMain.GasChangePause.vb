' Pauses a bump test or calibration so the operator can change the gas cylinder, and works out the
' valve open times for air flush and purge. ChangeGASPause stops the pump and the electromagnetic
' valve on each cradle whose device is bumping or calibrating. It then switches to solenoid 1 and
' asks for OK or Cancel. After that it restarts the pumps only on devices whose gas map uses the
' current or the previous cylinder. The operator's answer goes back through the ByRef flag, while
' a device write failure raises an error to the caller. setAirOpenTime starts from the global
' settings and raises each time to the largest flush or purge value found among the active
' solenoid and gas rows.
Option Strict Off
Option Explicit On
Imports DeviceDriver

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' cylinderCnt is a 1-based cylinder number that indexes device.CylinderGasMap; datRow must
        ''' supply SolenoidNo and CylinderName.
        ''' </summary>
        Private Sub ChangeGASPause(ByVal datRow As DataRow, ByVal cylinderCnt As Short, ByRef GAS2SelectCancel As Boolean)

                ' Reset first so the caller sees True only when this call's dialog was not
                ' confirmed.
                GAS2SelectCancel = False '2007/04/16 add

                Try


                        Dim time_1 As Date = Now
                        Dim airTemp As Date = time_1
                        Dim watchKeep As Boolean = False
                        Dim device As BaseDevice
                        Dim openFlag As Boolean = False
                        Dim closeFlag As Boolean = False
                        watchKeep = False
                        openFlag = False
                        closeFlag = False
                        Dim ret As Integer
                        Dim blCancel As Boolean
                        Dim i As Integer
                        Dim msg As String
                        Dim j As Short
                        Dim blClosed As Boolean
                        Dim air2Same As Boolean
                        i = 0
                        j = 0
                        blCancel = False
                        blClosed = False
                        air2Same = False
                        ' Only devices in Bump or Calibration status are touched. The pump is
                        ' stopped before its cradle's valve is closed, so no gas is pumped while
                        ' the cylinder is swapped.
                        For Each Cradle As Object In g_Cradles
                                device = Cradle.Device
                                If Not device Is Nothing Then
                                        If (device.Status = BaseDevice.EnumStatus.Bump Or device.Status = BaseDevice.EnumStatus.Calibration) Then
                                                ret = device.BalvePompWrite(0)
                                                If ret <> 0 Then
                                                        msg = g_ClsAppMessage.GetMessage("Message061")

                                                        WriteLogList(1, msg)
                                                        ' Only a pump failure marks the device as not
                                                        ' responding; a valve failure below just raises.
                                                        device.err = BaseDevice.Errors.DeviceNotResponding
                                                        ' The raised error leaves the loop through the
                                                        ' Catch, so cradles after the failing one keep
                                                        ' running and no dialog is shown.
                                                        Err.Raise(vbObjectError + 513, , msg)
                                                End If
                                                ret = device.Cradle.ElectromagneticValveControlWrite(0)
                                                If ret <> 0 Then
                                                        msg = g_ClsAppMessage.GetMessage("Message061")

                                                        WriteLogList(1, msg)
                                                        Err.Raise(vbObjectError + 513, , msg)
                                                End If
                                        End If
                                End If
                        Next
                        ' The solenoid is switched only after every active pump and valve has been
                        ' stopped.
                        ExclusiveSolenoid("sigSolenoid1")
                        If i = 0 And j = 0 Then
                                ' The prompt text depends on SolenoidNo: 2 and 3 each have their
                                ' own message, and any other value uses Message651.
                                If (datRow("SolenoidNo") = 2) Then
                                        msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message693"), datRow("CylinderName"), "", "")
                                ElseIf (datRow("SolenoidNo") = 3) Then
                                        msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message624"), datRow("CylinderName"), "", "")
                                Else
                                        msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message651"), datRow("CylinderName"), "", "")
                                End If
                        ElseIf i > 0 And j = 0 Then
                                msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message636"), datRow("CylinderName"), "(1-5)", "")
                        ElseIf i = 0 And j > 0 Then
                                msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message636"), datRow("CylinderName"), "(6-10)", "")
                        Else
                                msg = g_ClsStringHandler.FormatMessage(g_ClsAppMessage.GetMessage("Message637"), datRow("CylinderName"), "", "")
                        End If
                        ' The prompt is logged before the modal dialog blocks.
                        WriteLogList(1, msg)
                        ' MsgBox returns 1 for OK, so Cancel or closing the dialog sets the cancel
                        ' flag.
                        ret = MsgBox(msg, MsgBoxStyle.OkCancel)
                        '2007/04/16 add
                        If ret <> 1 Then
                                GAS2SelectCancel = True
                        End If
                        '2007/04/16 end
                        For Each Cradle As Object In g_Cradles
                                device = Cradle.Device
                                If Not device Is Nothing Then
                                        If (device.Status = BaseDevice.EnumStatus.Bump Or device.Status = BaseDevice.EnumStatus.Calibration) Then
                                                ' InStr returns 0 when "1" is absent. For example,
                                                ' cylinderCnt 3 checks map entries 1 and 2, while
                                                ' cylinderCnt 1 checks only entry 0, because AndAlso
                                                ' keeps index -1 from being read.
                                                If (Not (InStr(device.CylinderGasMap(cylinderCnt - 1), "1") = 0) _
                                                Or (cylinderCnt > 1 AndAlso Not (InStr(device.CylinderGasMap(cylinderCnt - 2), "1") = 0))) Then

                                                        ret = device.BalvePompWrite(1)
                                                        If ret <> 0 Then
                                                                msg = g_ClsAppMessage.GetMessage("Message061")

                                                                WriteLogList(1, msg)
                                                                device.err = BaseDevice.Errors.DeviceNotResponding
                                                                Err.Raise(vbObjectError + 513, , msg)
                                                        End If
                                                End If
                                        End If
                                End If
                        Next
                Catch ex As Exception
                        ' The bare Throw rethrows with the original stack trace, including errors
                        ' raised above.
                        Throw

                End Try

        End Sub
        ''' <summary>
        ''' All four values are outputs; whatever the caller passes in is overwritten.
        ''' </summary>
        Private Sub setAirOpenTime(ByRef airOpenB As Integer, ByRef airOpenC As Integer, ByRef PurgeAirOpenB As Integer, ByRef PurgeAirOpenC As Integer)
                ' Bump and calibration start from separate settings, so they can end up different
                ' when a setting is already above every row value.
                airOpenB = g_Setting.ValveOpenTimeAirBumpTest
                airOpenC = g_Setting.ValveOpenTimeAirCalibration
                PurgeAirOpenB = g_Setting.ValveOpenTimePurgeBumpTest
                PurgeAirOpenC = g_Setting.ValveOpenTimePurgeCalibration
                ' Rows whose Application is not positive are skipped. For example, with a bump
                ' setting of 10 and active rows with AirFlush 15 and 8, airOpenB becomes 15.
                For Each row As Object In dtbSolenoidAndGas.Rows
                        If row("Application") > 0 Then
                                ' A non-positive AirFlush never changes the times, so a row can
                                ' set purge time without flush time.
                                If row("AirFlush") > 0 Then
                                        If airOpenB < row("AirFlush") Then
                                                airOpenB = row("AirFlush")
                                        End If
                                        If airOpenC < row("AirFlush") Then
                                                airOpenC = row("AirFlush")
                                        End If
                                End If
                                ' Purge times are raised the same way as flush times, using
                                ' AirPurge in place of AirFlush.
                                If row("AirPurge") > 0 Then
                                        If PurgeAirOpenB < row("AirPurge") Then
                                                PurgeAirOpenB = row("AirPurge")
                                        End If
                                        If PurgeAirOpenC < row("AirPurge") Then
                                                PurgeAirOpenC = row("AirPurge")
                                        End If
                                End If
                        End If
                Next
        End Sub

End Class
