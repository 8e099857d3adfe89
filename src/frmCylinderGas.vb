''' <summary>
''' Lets the user edit cylinder and gas settings in the embedded CtrlCylinder control, then copies
''' them into the shared g_Setting object when the user confirms. On load, the control's Port is
''' cleared and initial is called before any editing happens. OK saves only when the form's own flag
''' or the control's IsModify flag is set, and only after a Yes/No/Cancel prompt. Saving copies 12
''' cylinders with 6 gas entries each, plus 4 inlets, then calls CommonCylinderWrite. Both flags are
''' reset before closing, so the Closing handler, which prompts whenever either flag is still set,
''' lets the form close without asking again.
''' </summary>
Public Class frmCylinderGas
    '=========================================================================
    '   Description: 是否有修改資料
    '
    '   Parameters:
    '       IsModify                as Boolean
    '
    '   Returns:
    '       Nothing
    '
    '   Revisions:
    '       1.0.0   2009/08/14  First Release
    '   
    '=========================================================================
    Private m_IsModify As Boolean = False

    '=========================================================================
    '   Description: 載入
    '
    '   Parameters:
    '       sender                  as System.Object 
    '       e                       as System.EventArgs           
    '
    '   Returns:
    '       Nothing
    '
    '   Revisions:
    '       1.0.0   2009/08/14  First Release
    '   
    '=========================================================================
    Private Sub frmCylinderGas_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        CtrlCylinder.Port = ""
        CtrlCylinder.initial()
    End Sub

    '=========================================================================
    '   Description: 按下OK
    '
    '   Parameters:
    '       sender                  as System.Object
    '       e                       as System.EventArgs
    '
    '   Returns:
    '       Nothing
    '
    '   Revisions:
    '       1.0.0   2009/08/14  First Release
    '   
    '=========================================================================
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim Message As String

        ' When nothing changed, the form closes with OK and no prompt or write, and the Closing
        ' handler finds both flags False and asks nothing.
        If m_IsModify = False And CtrlCylinder.IsModify = False Then
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
            Exit Sub
        End If

        Dim rst As DialogResult

        Message = g_ClsAppMessage.GetMessage("Message005")
        rst = System.Windows.Forms.MessageBox.Show(Message, Application.ProductName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)

        ' Cancel on the prompt leaves the form open with the edits still in the control.
        If rst = Windows.Forms.DialogResult.Cancel Then
            Exit Sub

        ElseIf rst = Windows.Forms.DialogResult.No Then
            ' No discards the edits; both flags are cleared before Close so frm_Closing does not
            ' ask a second time, and nothing is written.
            m_IsModify = False
            CtrlCylinder.IsModify = False
            Me.Close()
            Exit Sub

        End If

        ' Yes falls through to here; 0 To 11 gives 12 cylinders and 0 To 5 gives 6 gas entries per
        ' cylinder, so the control must answer for all of those indexes.
        For l_CylinderIndex As Integer = 0 To 11

            g_Setting.CommonCylinder(l_CylinderIndex) = CtrlCylinder.Cylinder(l_CylinderIndex)
            For l_GasIndex As Integer = 0 To 5
                g_Setting.CommonCylinderGas(l_CylinderIndex, l_GasIndex) = CtrlCylinder.CylinderGas(l_CylinderIndex, l_GasIndex)
            Next

        Next

        For l_InletIndex As Integer = 0 To 3
            g_Setting.CommonInlet(l_InletIndex) = CtrlCylinder.Inlet(l_InletIndex)
        Next

        ' Persists the values just copied; it must come after both loops so the write sees the
        ' complete set.
        g_Setting.CommonCylinderWrite()

        ' Flags are cleared before Close so frm_Closing does not prompt about edits that are
        ' already saved.
        m_IsModify = False
        CtrlCylinder.IsModify = False

        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    '=========================================================================
    '   Description: 按下Cancel
    '
    '   Parameters:
    '       sender                  as System.Object
    '       e                       as System.EventArgs
    '
    '   Returns:
    '       Nothing
    '
    '   Revisions:
    '       1.0.0   2009/08/14  First Release
    '   
    '=========================================================================
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' The flags are not cleared here, so unsaved edits still trigger the Closing prompt, where
        ' choosing Cancel keeps the form open.
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    '=========================================================================
    '   Description: 關閉視窗
    '
    '   Parameters:
    '       sender                  as System.Object
    '       e                       as System.EventArgs
    '
    '   Returns:
    '       Nothing
    '
    '   Revisions:
    '       1.0.0   2009/07/08  First Release
    '   
    '=========================================================================
    Private Sub frm_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim Message As String

        ' Runs on every close path, including the window's close button, but prompts only while a
        ' flag is still set.
        If (m_IsModify = True) Or (CtrlCylinder.IsModify) Then

            Dim rst As DialogResult

            Message = g_ClsAppMessage.GetMessage("Message056")
            rst = System.Windows.Forms.MessageBox.Show(Message, Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question)

            If rst = Windows.Forms.DialogResult.Cancel Then
                ' Cancelling the close keeps the form and its edits; OK lets it close without
                ' saving.
                e.Cancel = True
            End If

        End If

    End Sub


End Class
