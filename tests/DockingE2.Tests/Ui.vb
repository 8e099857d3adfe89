Imports System.Linq
Imports DockingE2

''' <summary>Drives the program's windows as a user would: waits while the message loop runs, answers dialogs.</summary>
Public Module Ui

    ''' <summary>Runs the message loop until the condition holds; False when the time runs out.</summary>
    Public Function WaitFor(ByVal condition As Func(Of Boolean), ByVal seconds As Integer) As Boolean
        Dim until As Date = Now.AddSeconds(seconds)
        While Now < until
            Application.DoEvents()
            If condition() Then Return True
            Threading.Thread.Sleep(50)
        End While
        Return condition()
    End Function

    ''' <summary>Each time a window whose type name is typeName is open, clicks its button with the given text.
    ''' Mono's MessageBox is a Form of type MessageBoxForm. A click may open a modal window whose message loop runs
    ''' this timer again: the open forms are copied first, and the timer clicks nothing until the click returns.</summary>
    Public Function Answer(ByVal typeName As String, ByVal buttonText As String) As Timer
        Return OnForm(typeName, Sub(f) Press(f, buttonText))
    End Function

    ''' <summary>Each time a window whose type name is typeName is open, runs act on it (one at a time, as Answer).</summary>
    Public Function OnForm(ByVal typeName As String, ByVal act As Action(Of Form)) As Timer
        Dim t As New Timer With {.Interval = 300}
        Dim busy As Boolean = False
        AddHandler t.Tick, Sub()
                               If busy Then Return
                               busy = True
                               Try
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                       If f.GetType().Name = typeName AndAlso f.Visible Then act(f)
                                   Next
                               Finally
                                   busy = False
                               End Try
                           End Sub
        t.Start()
        Return t
    End Function

    ''' <summary>Clicks the window's enabled button with the given text; False when it has none.</summary>
    Public Function Press(ByVal f As Control, ByVal buttonText As String) As Boolean
        Dim b As Button = FindButton(f, buttonText)
        If b IsNot Nothing Then b.PerformClick()
        Return b IsNot Nothing
    End Function

    Private Function FindButton(ByVal parent As Control, ByVal text As String) As Button
        For Each c As Control In parent.Controls
            If TypeOf c Is Button AndAlso c.Text.Replace("&", "") = text AndAlso c.Enabled Then Return DirectCast(c, Button)
            Dim b As Button = FindButton(c, text)
            If b IsNot Nothing Then Return b
        Next
        Return Nothing
    End Function

    ''' <summary>Starts the program as Sub Main does and shows its main window.</summary>
    Public Function StartMain() As String
        Dim dir As String = Boot.Start()
        If m_Watchdog IsNot Nothing Then m_Watchdog.Dispose()
        m_Watchdog = CloseForgottenMessages()
        g_MainForm = New frmMain
        g_MainForm.Show()
        Application.DoEvents()
        Return dir
    End Function

    Private m_Watchdog As Timer

    ''' <summary>A message box that no test answers within 30 s is closed, so that one test's fault cannot stop the run.</summary>
    Private Function CloseForgottenMessages() As Timer
        Dim seen As New Dictionary(Of Form, Date)
        Return OnForm("MessageBoxForm", Sub(f)
                                            If Not seen.ContainsKey(f) Then seen(f) = Now
                                            If Now > seen(f).AddSeconds(30) Then f.Close()
                                        End Sub)
    End Function

    Public Sub CloseMain()
        If g_MainForm IsNot Nothing Then
            g_MainForm.EnableComCheck = False
            For Each cra As BaseCradle In g_Cradles
                cra.AbortPolling()
            Next
            g_MainForm.Dispose()
            g_MainForm = Nothing
        End If
    End Sub

    ''' <summary>The number a SELECT COUNT(*) on the program's log database gives.</summary>
    Public Function Count(ByVal sql As String) As Integer
        Dim db As New General.OleDbCon(g_Setting.DataLocation, "<db-password>", 1000, 10)
        Try
            Return CInt(db.SelectSqlScalar(sql))
        Finally
            db.Disconnect()
        End Try
    End Function

End Module
