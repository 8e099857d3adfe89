''' <summary>
''' Message dialog that closes itself CloseSecond seconds after it is shown (or at OK). The device
''' windows show it when the detector is taken out of the station.
''' </summary>
Public Class frmTimingDialog

    Private m_CloseSecond As Integer
    Private m_CloseTime As Date

    Public Property Message1() As String
        Get
            Return lblMessage1.Text
        End Get
        Set(ByVal value As String)
            lblMessage1.Text = value
        End Set
    End Property

    Public Property Message2() As String
        Get
            Return lblMessage2.Text
        End Get
        Set(ByVal value As String)
            lblMessage2.Text = value
        End Set
    End Property

    Public Property CloseSecond() As Integer
        Get
            Return m_CloseSecond
        End Get
        Set(ByVal value As Integer)
            m_CloseSecond = value
        End Set
    End Property

    Private Sub frmTimingDialog_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        m_CloseTime = Now.AddSeconds(m_CloseSecond)
        tmrClose.Start()
    End Sub

    Private Sub tmrClose_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrClose.Tick
        If Now >= m_CloseTime Then
            tmrClose.Stop()
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        tmrClose.Stop()
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

End Class
