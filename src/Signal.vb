''' <summary>
''' Status lamp of the main window (sigPort, sigSolenoid1 to sigSolenoid4). The lamp is a circle
''' filled with the colour of d, inside a black frame FrameWidth pixels wide.
''' </summary>
Public Class Signal

    ''' <summary>
    ''' Lamp states. frmMain.SolenoidSignal returns the previous state through CShort, so the
    ''' values are Short.
    ''' </summary>
    Public Enum EnumSignal As Short
        OFF = 0
        GREEN = 1
    End Enum

    Private m_d As EnumSignal = EnumSignal.OFF
    Private m_FrameWidth As Integer = 1

    Public Property d() As EnumSignal
        Get
            Return m_d
        End Get
        Set(ByVal value As EnumSignal)
            m_d = value
            Invalidate()
        End Set
    End Property

    Public Property FrameWidth() As Integer
        Get
            Return m_FrameWidth
        End Get
        Set(ByVal value As Integer)
            m_FrameWidth = value
            Invalidate()
        End Set
    End Property

    Private Sub Signal_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Me.Paint
        Dim lampColor As Color
        If m_d = EnumSignal.GREEN Then
            lampColor = Color.Lime
        Else
            lampColor = Color.DimGray
        End If

        ' The circle fills the smaller side of the control, inside the frame.
        Dim side As Integer = Math.Min(ClientSize.Width, ClientSize.Height) - m_FrameWidth - 1
        If side <= 0 Then Exit Sub
        Dim rect As New Rectangle(m_FrameWidth \ 2, m_FrameWidth \ 2, side, side)

        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Using br As New SolidBrush(lampColor)
            e.Graphics.FillEllipse(br, rect)
        End Using
        If m_FrameWidth > 0 Then
            Using pn As New Pen(Color.Black, m_FrameWidth)
                e.Graphics.DrawEllipse(pn, rect)
            End Using
        End If
    End Sub

End Class
