Imports System.ComponentModel

''' <summary>
''' Program configuration (Config button). The settings are edited on a copy of g_Setting in a
''' property grid; OK copies the changed properties to g_Setting and saves them with WriteSetting
''' (INI file and M_RIGHTUSE). PowerSaving is True when the administrator password was given: only
''' then can the rights (category String506) and the passwords be changed.
''' </summary>
Public Class frmConfig

    Private m_PowerSaving As Boolean
    Private m_Setting As Setting
    ' Names of the top-level properties changed in the grid.
    Private m_Changed As New List(Of String)

    Public Sub New(ByVal PowerSaving As Boolean)
        InitializeComponent()

        m_PowerSaving = PowerSaving
        m_Setting = g_Setting.Clone()
        pgdSetting.SelectedObject = m_Setting

        If m_PowerSaving Then
            txtPassword.Text = m_Setting.Password
            txtMaintenancePassword.Text = m_Setting.MaintenancePassword
            txtUserPassword.Text = m_Setting.UserPassword
        Else
            grpPassword.Visible = False
            pgdSetting.Height = grpPassword.Bottom - pgdSetting.Top
        End If
    End Sub

    Private Sub pgdSetting_PropertyValueChanged(ByVal s As Object, ByVal e As PropertyValueChangedEventArgs) Handles pgdSetting.PropertyValueChanged
        ' A change of a sub-property (Font.Size) changes its top-level property.
        Dim item As GridItem = e.ChangedItem
        Do While item.Parent IsNot Nothing AndAlso item.Parent.GridItemType = GridItemType.Property
            item = item.Parent
        Loop
        If item.PropertyDescriptor Is Nothing Then Exit Sub

        If Not m_PowerSaving AndAlso item.PropertyDescriptor.Category = g_ClsAppMessage.GetMessage("String506") Then
            item.PropertyDescriptor.SetValue(m_Setting, e.OldValue)
            pgdSetting.Refresh()
            MessageBox.Show("Rights can be changed only with the administrator password.", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        If Not m_Changed.Contains(item.PropertyDescriptor.Name) Then m_Changed.Add(item.PropertyDescriptor.Name)
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            Dim props As PropertyDescriptorCollection = TypeDescriptor.GetProperties(m_Setting)
            For Each name As String In m_Changed
                props(name).SetValue(g_Setting, props(name).GetValue(m_Setting))
            Next
            If m_PowerSaving Then
                g_Setting.Password = txtPassword.Text
                g_Setting.MaintenancePassword = txtMaintenancePassword.Text
                g_Setting.UserPassword = txtUserPassword.Text
            End If

            If g_Setting.WriteSetting() <> 0 Then
                MessageBox.Show(g_ClsAppMessage.GetMessage("Message000"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            Me.DialogResult = Windows.Forms.DialogResult.OK

        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, ex.Message & vbNewLine & ex.StackTrace)
            MessageBox.Show(g_ClsAppMessage.GetMessage("Message000"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

End Class
