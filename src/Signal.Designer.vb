<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Signal
    Inherits System.Windows.Forms.UserControl

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'Signal
        '
        Me.DoubleBuffered = True
        Me.ResizeRedraw = True
        Me.Name = "Signal"
        Me.Size = New System.Drawing.Size(16, 16)
        Me.ResumeLayout(False)
    End Sub

End Class
