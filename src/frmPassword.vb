''' <summary>
''' Asks for a password. New() checks the program passwords held in M_RIGHTUSE (through g_Setting):
''' the administrator password (Password) closes with Yes, the maintenance or user password with
''' OK. New(password) checks only the given station password and closes with OK. Cancel closes
''' with Cancel; a wrong password is refused and the dialog stays open.
''' After the dialog PasswordType holds the level of the password given: 2 user, 3 maintenance,
''' 5 administrator (all option tabs of the device windows). For a station it stays as the caller
''' set it.
''' </summary>
Public Class frmPassword

    Private Const LEVEL_USER As Integer = 2
    Private Const LEVEL_MAINTENANCE As Integer = 3
    Private Const LEVEL_ADMINISTRATOR As Integer = 5

    Private m_PasswordType As enumPasswordTypes
    Private m_IsStation As Boolean = False
    Private m_StationPassword As String = ""

    Public Sub New(ByVal password As String)
        Me.New()
        m_IsStation = True
        m_StationPassword = password
    End Sub

    Public Property PasswordType() As enumPasswordTypes
        Get
            Return m_PasswordType
        End Get
        Set(ByVal value As enumPasswordTypes)
            m_PasswordType = value
        End Set
    End Property

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim entered As String = txtPassword.Text

        If m_IsStation Then
            If entered = NullToEmpty(m_StationPassword) Then
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Exit Sub
            End If
        ElseIf entered = NullToEmpty(g_Setting.Password) Then
            m_PasswordType = CType(LEVEL_ADMINISTRATOR, enumPasswordTypes)
            Me.DialogResult = Windows.Forms.DialogResult.Yes
            Exit Sub
        ElseIf entered = NullToEmpty(g_Setting.MaintenancePassword) Then
            m_PasswordType = CType(LEVEL_MAINTENANCE, enumPasswordTypes)
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Exit Sub
        ElseIf entered = NullToEmpty(g_Setting.UserPassword) Then
            m_PasswordType = CType(LEVEL_USER, enumPasswordTypes)
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Exit Sub
        End If

        MessageBox.Show("The password is incorrect.", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        txtPassword.Text = ""
        txtPassword.Focus()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Function NullToEmpty(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value
    End Function

End Class
