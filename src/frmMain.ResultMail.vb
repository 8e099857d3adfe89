' Builds the plain-text result blocks for a device's bump test and calibration, and handles the
' Reload menu command of the main form. The two formatters share one layout. They first decide
' which sensor slots are present. They then append one tab-separated row per field, with present
' sensors first in index order and an asterisk filler column for each absent slot, and finish with
' one Result Time line per slot. Values come from the device's per-sensor SDM records and
' configuration readings, formatted by g_ClsOther.GasValueAtFormatSendPointSDM with each sensor's
' Point value. The Reload handler copies the list view selection into the devices' IsSelected
' flags, asks for confirmation, and then moves the selected devices to Reload status.
Option Strict Off
Option Explicit On

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " System.Windows.Forms.Form "

    ''' <summary>
    ''' Returns the bump-test block as rows for Gas Name, Full Scale, Test Gas, Test Result and
    ''' Pass/Fail, each ending in vbNewLine, followed by one Result Time line per sensor slot and a
    ''' closing blank line. The device is only read here; nothing on it is assigned.
    ''' </summary>
    Private Function SDMResultFormBump(ByRef dev As BaseDevice) As String
        Dim intSensorCount As Integer
        Dim SensorExist() As Boolean
        Dim intA, i, intIndex, ResultTime As Integer
        Dim strTemp As String = ""
        Dim strValue As String
        Dim blnSDMData As Boolean = False
        With dev
            'DEC.08.2011
            intSensorCount = SensorCount(dev.Model)
            ' Sizing the array from the model's sensor count means a count of zero gives an empty
            ' array, so every loop is skipped and only the row labels and line breaks are
            ' produced.
            ReDim SensorExist(intSensorCount - 1)
            ' A slot counts as present only if its GasCombination reading is above zero and at
            ' least one cylinder map entry marks it.
            For intA = 0 To intSensorCount - 1
                SensorExist(intA) = False
                If .GasCombination.Read.Sensor(intA) > 0 Then
                    For intIndex = 0 To dtbSolenoidAndGas.Rows.Count - 1
                        ' Each CylinderGasMap entry, scanned up to the row count of
                        ' dtbSolenoidAndGas, is read as a flag string in which character intA+1 is
                        ' "1" when that cylinder feeds sensor intA. Mid is 1-based, hence the +1,
                        ' and it returns an empty string past the end, so a short map entry counts
                        ' as not marked.
                        If Mid(.CylinderGasMap(intIndex), intA + 1, 1) = "1" Then
                            SensorExist(intA) = True
                            Exit For
                        End If
                    Next
                    If SensorExist(intA) Then
                        ' One present sensor with PassFailZero = 1 is enough to set blnSDMData for
                        ' the whole device. That single flag then switches the Test Gas source and
                        ' the pass/fail field for every sensor.
                        If .SDMDataBump(intA).PassFailZero = 1 Then
                            blnSDMData = True
                        End If
                    End If
                End If
            Next
            'DEC.08.2011
            'bump gas name
            strTemp &= "Gas Name     :"
            ' Columns are not kept at fixed sensor positions. For example, with four slots where
            ' slot 1 is absent, the columns are sensors 0, 2 and 3 followed by one filler column,
            ' and every later row uses the same order, so the columns stay aligned.
            For i = 0 To intSensorCount - 1
                If SensorExist(i) Then strTemp &= vbTab & .AllGasData.Read.GasName3(i) & "(" & .AllGasData.Read.Unit(i).PadRight(4) & ")"
            Next
            ' Filler for an absent slot in this row is nine asterisks, built by padding a single
            ' "*" to width 9.
            For i = 0 To intSensorCount - 1
                If Not SensorExist(i) Then strTemp &= vbTab & "*".PadLeft(9, "*")
            Next
            'bump full scale
            strTemp &= vbNewLine
            strTemp &= "Full Scale   :"
            For i = 0 To intSensorCount - 1
                If SensorExist(i) Then
                    strValue = g_ClsOther.GasValueAtFormatSendPointSDM(True, .FullScale.Read.Data(i), .Point.Read.Point(i))
                    ' When the formatter returns five asterisks, the value is padded with a sixth
                    ' asterisk. Any other value is right-aligned with spaces to width 6, matching
                    ' the six-asterisk filler of absent slots.
                    If strValue = "*****" Then
                        strValue = strValue.PadLeft(6, "*")
                    Else
                        strValue = strValue.PadLeft(6)
                    End If
                    strTemp &= vbTab & strValue
                End If
            Next
            For i = 0 To intSensorCount - 1
                If Not (SensorExist(i)) Then
                    strValue = "*".PadLeft(6, "*")
                    strTemp &= vbTab & strValue
                End If
            Next
            'test gas
            strTemp &= vbNewLine
            strTemp &= "Test Gas     :"
            For i = 0 To intSensorCount - 1
                If SensorExist(i) Then
                    ' When blnSDMData is set, the Test Gas row shows the AutoCALDensity sensor
                    ' value. Otherwise it shows the bump record's Before_TestGas.
                    If blnSDMData Then
                        strValue = g_ClsOther.GasValueAtFormatSendPointSDM(True, .AutoCALDensity.Read.SensorValue(i), .Point.Read.Point(i))
                    Else
                        strValue = g_ClsOther.GasValueAtFormatSendPointSDM(True, .SDMDataBump(i).Before_TestGas, .Point.Read.Point(i))
                    End If
                    If strValue = "*****" Then
                        strValue = strValue.PadLeft(6, "*")
                    Else
                        strValue = strValue.PadLeft(6)
                    End If
                    strTemp &= vbTab & strValue
                End If
            Next
            For i = 0 To intSensorCount - 1
                If Not (SensorExist(i)) Then
                    strValue = "*".PadLeft(6, "*")
                    strTemp &= vbTab & strValue
                End If
            Next
            'test result
            strTemp &= vbNewLine
            strTemp &= "Test Result  :"
            For i = 0 To intSensorCount - 1
                If SensorExist(i) Then
                    strValue = g_ClsOther.GasValueAtFormatSendPointSDM(True, .SDMDataBump(i).After_TestResult, .Point.Read.Point(i))
                    If strValue = "*****" Then
                        strValue = strValue.PadLeft(6, "*")
                    Else
                        strValue = strValue.PadLeft(6)
                    End If
                    strTemp &= vbTab & strValue
                End If
            Next
            For i = 0 To intSensorCount - 1
                If Not (SensorExist(i)) Then
                    strValue = "*".PadLeft(6, "*")
                    strTemp &= vbTab & strValue
                End If
            Next
            'pass fail
            strTemp &= vbNewLine
            strTemp &= "Pass/Fail?   :"
            For i = 0 To intSensorCount - 1
                If SensorExist(i) Then
                    ' Device error codes are checked before any per-sensor data. So err -4 prints
                    ' FLOW, and DeviceNotResponding or -9 print TXER, for every present sensor
                    ' regardless of its pass/fail fields.
                    If .err = -4 Then
                        strTemp &= vbTab & "FLOW"
                    ElseIf .err = BaseDevice.Errors.DeviceNotResponding Then
                        strTemp &= vbTab & "TXER"
                    ElseIf .err = -9 Then
                        strTemp &= vbTab & "TXER"
                    ElseIf blnSDMData Then
                        If .SDMDataBump(i).PassFailZero = 1 Then
                            strTemp &= vbTab & "FAIL"
                        ElseIf .SDMDataBump(i).PassFailZero = 0 Then
                            strTemp &= vbTab & "PASS"
                        Else
                            strTemp &= vbTab & "*".PadLeft(4, "*")
                        End If
                    Else
                        If .SDMDataBump(i).PassFail = 1 Then
                            strTemp &= vbTab & "FAIL"
                        ElseIf .SDMDataBump(i).PassFail = 0 Then
                            strTemp &= vbTab & "PASS"
                        Else
                            strTemp &= vbTab & "*".PadLeft(4, "*")
                        End If
                    End If
                End If
            Next
            For i = 0 To intSensorCount - 1
                If Not (SensorExist(i)) Then
                    strTemp &= vbTab & "*".PadLeft(4, "*")
                End If
            Next
            'result time
            strTemp &= vbNewLine
            ' ResultTime is a running line label, not a sensor index. With slots 0 and 2 present
            ' out of three, sensor 0 prints as Result Time1, sensor 2 as Result Time2, and the
            ' absent slot 1 as Result Time3.
            ResultTime = 1
            For i = 0 To intSensorCount - 1
                If SensorExist(i) Then
                    ' Any negative err, including the FLOW and TXER cases above, replaces the date
                    ' and time with asterisk runs of 10 and 8 characters, the widths of the
                    ' yyyy/MM/dd and HH:mm:ss patterns.
                    If .err < 0 Then
                        strTemp &= "Result Time" & ResultTime & " :" & vbTab & _
                        "*".PadLeft(10, "*") & vbTab & _
                        "*".PadLeft(8, "*") & vbNewLine
                    Else
                        strTemp &= "Result Time" & ResultTime & " :" & vbTab & _
                        Format(.SDMDataBump(i).ResultTime, "yyyy/MM/dd") & vbTab & _
                        Format(.SDMDataBump(i).ResultTime, "HH:mm:ss") & vbNewLine
                    End If
                    ResultTime += 1
                End If
            Next
            ' Absent slots continue the numbering after the present ones, so the count of Result
            ' Time lines always equals the model's sensor count.
            For i = 0 To intSensorCount - 1
                If Not (SensorExist(i)) Then
                    strTemp &= "Result Time" & ResultTime & " :" & vbTab & _
                    "*".PadLeft(10, "*") & vbTab & _
                    "*".PadLeft(8, "*") & vbNewLine
                    ResultTime += 1
                End If
            Next
            ' The trailing blank line separates this block from whatever text the caller appends
            ' next.
            strTemp &= vbNewLine
        End With
        Return strTemp
    End Function

    ''' <summary>
    ''' Builds the calibration counterpart of SDMResultFormBump from the SDMDataCal records. It has
    ''' a Cal Gas row that always uses the AutoCALDensity value, and Before Cal and After Cal rows
    ''' where the bump form has a single Test Gas and a Test Result row. Here blnSDMData only
    ''' affects the Pass/Fail row.
    ''' </summary>
    Private Function SDMResultFormCal(ByRef dev As BaseDevice) As String
        Dim intSensorCount As Integer
        Dim SensorExist() As Boolean
        Dim intA, i, intIndex, ResultTime As Integer
        Dim strTemp As String = ""
        Dim strValue As String
        Dim blnSDMData As Boolean = False
        With dev
            'DEC.08.2011
            intSensorCount = SensorCount(dev.Model)
            ReDim SensorExist(intSensorCount - 1)
            For intA = 0 To intSensorCount - 1
                SensorExist(intA) = False
                If .GasCombination.Read.Sensor(intA) > 0 Then
                    For intIndex = 0 To dtbSolenoidAndGas.Rows.Count - 1
                        If Mid(.CylinderGasMap(intIndex), intA + 1, 1) = "1" Then
                            SensorExist(intA) = True
                            Exit For
                        End If
                    Next
                    If SensorExist(intA) Then
                        ' The presence test matches the bump form, but the flag is taken from the
                        ' calibration records, so the two blocks for one device can choose
                        ' different pass/fail fields.
                        If .SDMDataCal(intA).PassFailZero = 1 Then
                            blnSDMData = True
                        End If
                    End If
                End If
            Next
            'DEC.08.2011
            'cal gas name
            strTemp &= "Gas Name     :"
            For i = 0 To intSensorCount - 1
                If SensorExist(i) Then strTemp &= vbTab & .AllGasData.Read.GasName3(i) & "(" & .AllGasData.Read.Unit(i).PadRight(4) & ")"
            Next
            For i = 0 To intSensorCount - 1
                If Not (SensorExist(i)) Then strTemp &= vbTab & "*".PadLeft(9, "*")
            Next
            'cal full scale
            strTemp &= vbNewLine
            strTemp &= "Full Scale   :"
            For i = 0 To intSensorCount - 1
                If SensorExist(i) Then
                    strValue = g_ClsOther.GasValueAtFormatSendPointSDM(True, .FullScale.Read.Data(i), .Point.Read.Point(i))
                    If strValue = "*****" Then
                        strValue = strValue.PadLeft(6, "*")
                    Else
                        strValue = strValue.PadLeft(6)
                    End If
                    strTemp &= vbTab & strValue
                End If
            Next
            For i = 0 To intSensorCount - 1
                If Not (SensorExist(i)) Then
                    strValue = "*".PadLeft(6, "*")
                    strTemp &= vbTab & strValue
                End If
            Next
            'cal gas
            strTemp &= vbNewLine
            ' Unlike the bump Test Gas row, this row does not depend on blnSDMData.
            strTemp &= "Cal Gas      :"
            For i = 0 To intSensorCount - 1
                If SensorExist(i) Then
                    strValue = g_ClsOther.GasValueAtFormatSendPointSDM(True, .AutoCALDensity.Read.SensorValue(i), .Point.Read.Point(i))
                    If strValue = "*****" Then
                        strValue = strValue.PadLeft(6, "*")
                    Else
                        strValue = strValue.PadLeft(6)
                    End If
                    strTemp &= vbTab & strValue
                End If
            Next
            For i = 0 To intSensorCount - 1
                If Not (SensorExist(i)) Then
                    strValue = "*".PadLeft(6, "*")
                    strTemp &= vbTab & strValue
                End If
            Next
            'before cal
            strTemp &= vbNewLine
            ' Before Cal uses the calibration record's Before_TestGas, and After Cal below uses
            ' its After_TestResult, both formatted and padded to six characters like the other
            ' numeric rows.
            strTemp &= "Before Cal   :"
            For i = 0 To intSensorCount - 1
                If SensorExist(i) Then
                    strValue = g_ClsOther.GasValueAtFormatSendPointSDM(True, .SDMDataCal(i).Before_TestGas, .Point.Read.Point(i))
                    If strValue = "*****" Then
                        strValue = strValue.PadLeft(6, "*")
                    Else
                        strValue = strValue.PadLeft(6)
                    End If
                    strTemp &= vbTab & strValue
                End If
            Next
            For i = 0 To intSensorCount - 1
                If Not (SensorExist(i)) Then
                    strValue = "*".PadLeft(6, "*")
                    strTemp &= vbTab & strValue
                End If
            Next
            'after cal
            strTemp &= vbNewLine
            strTemp &= "After Cal    :"
            For i = 0 To intSensorCount - 1
                If SensorExist(i) Then
                    strValue = g_ClsOther.GasValueAtFormatSendPointSDM(True, .SDMDataCal(i).After_TestResult, .Point.Read.Point(i))
                    If strValue = "*****" Then
                        strValue = strValue.PadLeft(6, "*")
                    Else
                        strValue = strValue.PadLeft(6)
                    End If
                    strTemp &= vbTab & strValue
                End If
            Next
            For i = 0 To intSensorCount - 1
                If Not (SensorExist(i)) Then
                    strValue = "*".PadLeft(6, "*")
                    strTemp &= vbTab & strValue
                End If
            Next
            'pass fail
            strTemp &= vbNewLine
            strTemp &= "Pass/Fail?   :"
            For i = 0 To intSensorCount - 1
                If SensorExist(i) Then
                    If .err = -4 Then
                        strTemp &= vbTab & "FLOW"
                    ElseIf .err = BaseDevice.Errors.DeviceNotResponding Then
                        strTemp &= vbTab & "TXER"
                    ElseIf .err = -9 Then
                        strTemp &= vbTab & "TXER"
                    ElseIf blnSDMData Then
                        If .SDMDataCal(i).PassFailZero = 1 Then
                            strTemp &= vbTab & "FAIL"
                        ElseIf .SDMDataCal(i).PassFailZero = 0 Then
                            strTemp &= vbTab & "PASS"
                        Else
                            strTemp &= vbTab & "*".PadLeft(4, "*")
                        End If
                    Else
                        If .SDMDataCal(i).PassFail = 1 Then
                            strTemp &= vbTab & "FAIL"
                        ElseIf .SDMDataCal(i).PassFail = 0 Then
                            strTemp &= vbTab & "PASS"
                        Else
                            strTemp &= vbTab & "*".PadLeft(4, "*")
                        End If
                    End If
                End If
            Next
            For i = 0 To intSensorCount - 1
                If Not (SensorExist(i)) Then
                    strTemp &= vbTab & "*".PadLeft(4, "*")
                End If
            Next
            'result time
            strTemp &= vbNewLine
            ResultTime = 1
            For i = 0 To intSensorCount - 1
                If SensorExist(i) Then
                    ' A negative err masks every present sensor's calibration time, even when that
                    ' sensor's record holds a time.
                    If .err < 0 Then
                        strTemp &= "Result Time" & ResultTime & " :" & vbTab & _
                        "*".PadLeft(10, "*") & vbTab & _
                        "*".PadLeft(8, "*") & vbNewLine
                    Else
                        strTemp &= "Result Time" & ResultTime & " :" & vbTab & _
                        Format(.SDMDataCal(i).ResultTime, "yyyy/MM/dd") & vbTab & _
                        Format(.SDMDataCal(i).ResultTime, "HH:mm:ss") & vbNewLine
                    End If
                    ResultTime += 1
                End If
            Next
            For i = 0 To intSensorCount - 1
                If Not (SensorExist(i)) Then
                    strTemp &= "Result Time" & ResultTime & " :" & vbTab & _
                    "*".PadLeft(10, "*") & vbTab & _
                    "*".PadLeft(8, "*") & vbNewLine
                    ResultTime += 1
                End If
            Next
            strTemp &= vbNewLine
        End With
        Return strTemp
    End Function

    ''' <summary>
    ''' Marks the devices selected in lvwDevice for reload after the user confirms. Devices already
    ''' busy with a standby, clear-logs, reload, load or download status are dropped from the
    ''' selection instead.
    ''' </summary>
    Private Sub mniReload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniReload.Click
        Dim strMessage As String
        Dim objCradle As BaseCradle
        Dim objDevice As BaseDevice
        Dim lviItem As ListViewItem
        Dim blnSelected As Boolean
        Try
            blnSelected = False
            For Each lviItem In lvwDevice.Items
                ' Each list row is matched to a live device by its serial number and model
                ' columns. Rows with no matching device are deselected and never marked.
                objDevice = g_Cradles.DeviceBySerialNo(lviItem.SubItems(chdSerialNo.Index).Text, lviItem.SubItems(chdModel.Index).Text)
                If lviItem.Selected Then
                    If Not objDevice Is Nothing Then
                        ' Only devices outside these six statuses may be selected. A busy device
                        ' has both its list row and its IsSelected flag cleared, so the cradle
                        ' loop below skips it.
                        If objDevice.Status <> BaseDevice.EnumStatus.BumpStandby And _
                           objDevice.Status <> BaseDevice.EnumStatus.CalibrationStandby And _
                           objDevice.Status <> BaseDevice.EnumStatus.ClearLogs And _
                           objDevice.Status <> BaseDevice.EnumStatus.Reload And _
                           objDevice.Status <> BaseDevice.EnumStatus.Load And _
                           objDevice.Status <> BaseDevice.EnumStatus.Download Then
                            blnSelected = True
                            objDevice.IsSelected = True
                        Else
                            lviItem.Selected = False
                            objDevice.IsSelected = False
                        End If
                    Else
                        lviItem.Selected = False
                    End If
                Else
                    ' Clearing the flag on unselected rows keeps marks from an earlier selection
                    ' from carrying over into this reload.
                    If Not objDevice Is Nothing Then objDevice.IsSelected = False
                End If
            Next
            ' If no eligible device is left, the command ends without a prompt and changes no
            ' status.
            If Not blnSelected Then
                Exit Sub
            End If
            ' The IsSelected flags are already updated before this prompt, so choosing Cancel
            ' leaves them as set but changes no device status or polling.
            strMessage = g_ClsAppMessage.GetMessage("Message683")
            If MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.Cancel Then
                Exit Sub
            End If
            ' Reload is driven from the cradles rather than the list rows, so only devices
            ' currently held by a cradle and marked IsSelected are switched.
            For Each objCradle In g_Cradles
                If Not objCradle.Device Is Nothing Then
                    If objCradle.Device.IsSelected Then
                        ' Polling for the cradle is turned off before its device's status is set
                        ' to Reload.
                        objCradle.EnablePolling = False
                        objCradle.Device.Status = BaseDevice.EnumStatus.Reload
                    End If
                End If
            Next
        Catch ex As Exception
            ' Any exception is logged with its message and stack trace and reported to the user
            ' with a generic error message. Devices already switched before the failure keep their
            ' Reload status.
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            strMessage = g_ClsAppMessage.GetMessage("Message000")
            MessageBox.Show(strMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

End Class
