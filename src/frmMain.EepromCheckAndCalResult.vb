' Waits for a device's EEPROM write to finish and, after a calibration run, applies each docked
' device's calibration outcome. EEPROM_Check polls the device once a second for up to one minute.
' It reports failure through dev.err (-7 for a timeout, -9 for any other exception) instead of
' letting the exception escape. CalResult walks g_Cradles and restores each device's status after
' calibration. It sets the cradle's calibration LED by outcome and queues result mail. It then
' clears the error code, re-enables polling and schedules auto power-off, and sends the mail in
' its Finally block.
#Region "Import"

Imports System.Net.Sockets
Imports System.Threading
Imports DockingE2.General

#End Region

Partial Public Class frmMain
    Inherits Form

    ''' <summary>
    ''' Returns True only when CheckComplete("DW") succeeds in time; on a timeout or an exception
    ''' the return value is never assigned, so the caller gets False.
    ''' </summary>
    Function EEPROM_Check(ByVal dev As BaseDevice, ByVal checkOnly As Boolean) As Boolean

        Dim result As Boolean = (False)
        Dim msgText As String

        Try
            Dim deadline As Date
            deadline = Now.AddMinutes(1)
            ' Sleep paces the poll at roughly 60 attempts, and DoEvents keeps the form responsive
            ' while this runs on the UI thread.
            Do While Now < deadline
                result = dev.CheckComplete("DW")
                If result Then
                    Exit Do
                End If
                System.Threading.Thread.Sleep(1000)
                Application.DoEvents()
            Loop
            If Now > deadline Then
                dev.err = -7
                msgText = g_ClsAppMessage.GetMessage("Message576")
                ' Err.Raise throws into the Catch below, which recognises this number and leaves
                ' the -7 code and timeout message in place.
                Err.Raise(vbObjectError + 513, , msgText)
            End If
            EEPROM_Check = result
        Catch ex As Exception
            ' Err.Number is also set for ordinary exceptions, so any error other than the timeout
            ' is recorded as -9 with its message.
            If Not Err.Number = vbObjectError + 513 Then
                dev.err = -9
                dev.ErrDescription = "EEPROM_Check()" & ex.Message
                g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
            End If
        End Try
    End Function

    ''' <summary>
    ''' LEDs and device state are updated whether or not doneCal is set; doneCal only controls
    ''' building the result text and queuing mail.
    ''' </summary>
    Private Sub CalResult(ByVal calDatePc As Date, ByVal doneCal As Boolean)
        Dim objMail As New modMail
        Dim nCount As Integer = (0)
        Dim r As Integer
        Dim dev As BaseDevice
        Dim item As Object
        Dim result As String = ""

        Try
            For Each item In g_Cradles
                dev = item.Device
                If dev IsNot Nothing Then
                    If dev.Status = BaseDevice.EnumStatus.Calibration Then
                        dev.Status = dev.LastStatus
                        If doneCal Then
                            result = BRAVANIAResultFormHead(dev, calDatePc, "CALIBRATION")
                            result &= BRAVANIAResultFormCal(dev)
                        End If
                        If dev.CalibrationIsFail Then
                            r = dev.Cradle.CradleLEDWrite(BaseCradle.EnumLED.RED, BaseCradle.EnumLEDPosition.CAL)
                            ' Failed calibrations are mailed whenever e-mail is enabled; nCount
                            ' counts the queued results so Send runs only if there is something to
                            ' send.
                            If doneCal AndAlso g_Setting.SendEmail Then
                                objMail.Init(g_Setting.SendFrom, g_Setting.SendTo, g_Setting.EmailServerIP.Replace(" ", ""), g_Setting.EmailServerIP, g_Setting.TimeZone)
                                objMail.addMailData("Result of " & dev.SerialNumber.Read, result)
                                g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, result)
                                nCount += 1
                            End If
                        Else
                            r = dev.Cradle.CradleLEDWrite(BaseCradle.EnumLED.GREEN, BaseCradle.EnumLEDPosition.CAL)
                            ' Passing calibrations are mailed only when SendOnlyFail is off.
                            If doneCal AndAlso g_Setting.SendEmail AndAlso g_Setting.SendOnlyFail = False Then
                                objMail.Init(g_Setting.SendFrom, g_Setting.SendTo, g_Setting.EmailServerIP.Replace(" ", ""), g_Setting.EmailServerIP, g_Setting.TimeZone)
                                objMail.addMailData("Result of " & dev.SerialNumber.Read, result)
                                g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, result)
                                nCount += 1
                            End If
                        End If
                        ' If the restored LastStatus was itself Calibration, the device falls back
                        ' to Standby with an orange LED.
                        If dev.Status = BaseDevice.EnumStatus.Calibration Then
                            dev.Status = BaseDevice.EnumStatus.Standby
                            r = dev.Cradle.CradleLEDWrite(BaseCradle.EnumLED.ORANGE, BaseCradle.EnumLEDPosition.CAL)
                        End If
                    ElseIf dev.Status = BaseDevice.EnumStatus.CalibrationError And dev.err <> 0 Then
                        If doneCal Then
                            result = BRAVANIAResultFormHead(dev, calDatePc, "CALIBRATION")
                            result &= BRAVANIAResultFormCal(dev)
                        End If
                        Select Case dev.err
                            Case -4
                                ' Error code -4 blinks green; every other nonzero code blinks red.
                                r = dev.Cradle.CradleLEDWrite(BaseCradle.EnumLED.BLINK_GREEN, BaseCradle.EnumLEDPosition.CAL)
                            Case Else
                                r = dev.Cradle.CradleLEDWrite(BaseCradle.EnumLED.BLINK_RED, BaseCradle.EnumLEDPosition.CAL)
                        End Select
                        If doneCal AndAlso g_Setting.SendEmail Then
                            objMail.Init(g_Setting.SendFrom, g_Setting.SendTo, g_Setting.EmailServerIP.Replace(" ", ""), g_Setting.EmailServerIP, g_Setting.TimeZone)
                            objMail.addMailData("Result of " & dev.SerialNumber.Read, result)
                            g_AppLog.WriteLine(AppLog.EnumLogMode.DEBUG, result)
                            nCount += 1
                        End If
                    End If
                    ' Runs for every present device, including those in neither calibration state,
                    ' so all error codes are cleared and polling resumes.
                    dev.err = 0
                    dev.Cradle.EnablePolling = True
                    ' For example, a WaitingTimeForAutoPowerOff of 300 schedules power-off five
                    ' minutes from now.
                    dev.AutoPowerOffTime = Now.AddSeconds(g_Setting.WaitingTimeForAutoPowerOff)
                End If
            Next
        Catch ex As Exception
            g_AppLog.WriteLine(AppLog.EnumLogMode.RELEASE, ex.Message & vbCrLf & ex.StackTrace)
        Finally
            ' Being in Finally, mail queued before an exception is still sent.
            If doneCal AndAlso nCount > 0 Then objMail.Send()
            objMail = Nothing
        End Try
    End Sub

End Class
