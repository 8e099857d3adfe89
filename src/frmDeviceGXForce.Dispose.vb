' Releases the form's components container only on explicit disposal, then always hands off to the
' base Form's cleanup.
Imports FileIOPermissionAccess = System.Security.Permissions.FileIOPermissionAccess
Imports System.Threading
Imports DockingE2.modGXForce
Imports Microsoft.Win32
Partial Public Class frmDeviceGXForce
    Inherits System.Windows.Forms.Form
#Region "Member"
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' When disposing is False, as during finalization, managed objects may already be
        ' collected, so only base cleanup runs.
        If disposing Then
            If components IsNot Nothing Then components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
#End Region
End Class
