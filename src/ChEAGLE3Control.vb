' Partial class whose constructor only calls InitializeComponent to build the control's
' components.
Partial Public Class ChEAGLE3Control
#Region "   constructor"

    Public Sub New()
        InitializeComponent()
    End Sub

#End Region

End Class
