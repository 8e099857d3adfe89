Imports System.Net.Mail

''' <summary>
''' Mail of test results. The callers queue one message per detector with Init and addMailData and
''' send them all at once with Send, over SMTP (port 25) to the mail server of the settings.
''' </summary>
Public Class modMail

    Private m_SendFrom As String = ""
    Private m_SendTo As String = ""
    Private m_Server As String = ""
    Private m_ServerIP As String = ""
    Private m_TimeZone As String = ""
    Private m_Subjects As New List(Of String)
    Private m_Bodies As New List(Of String)

    ''' <summary>
    ''' server is the address the mail goes to (the callers pass EmailServerIP without spaces);
    ''' serverIP is the setting as entered and is only logged. The Date header of each message is
    ''' written by System.Net.Mail from the local clock, whose offset is timeZone.
    ''' </summary>
    Public Sub Init(ByVal sendFrom As String, ByVal sendTo As String, ByVal server As String, ByVal serverIP As String, ByVal timeZone As String)
        m_SendFrom = sendFrom
        m_SendTo = sendTo
        m_Server = server
        m_ServerIP = serverIP
        m_TimeZone = timeZone
    End Sub

    Public Sub addMailData(ByVal subject As String, ByVal body As String)
        m_Subjects.Add(subject)
        m_Bodies.Add(body)
    End Sub

    ''' <summary>
    ''' Sends the queued messages and empties the queue. A message that cannot be sent is logged;
    ''' the others are still sent. Nothing is thrown, since the callers send from Finally blocks.
    ''' </summary>
    Public Sub Send()
        Dim i As Integer
        Dim client As SmtpClient = Nothing
        Try
            client = New SmtpClient(m_Server, 25)
            ' Several addresses may be given, separated by ";" or ",".
            Dim sendTo As String = m_SendTo.Replace(";", ",")
            For i = 0 To m_Subjects.Count - 1
                Try
                    Using msg As New MailMessage(m_SendFrom, sendTo)
                        msg.Subject = m_Subjects(i)
                        msg.Body = m_Bodies(i)
                        msg.SubjectEncoding = System.Text.Encoding.UTF8
                        msg.BodyEncoding = System.Text.Encoding.UTF8
                        client.Send(msg)
                    End Using
                    g_AppLog.WriteLine(General.AppLog.EnumLogMode.DEBUG, "Mail sent to " & m_SendTo & " via " & m_ServerIP & " (" & m_TimeZone & "): " & m_Subjects(i))
                Catch ex As Exception
                    g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, "Mail to " & m_SendTo & " via " & m_ServerIP & " failed: " & ex.Message & vbNewLine & ex.StackTrace)
                End Try
            Next
        Catch ex As Exception
            g_AppLog.WriteLine(General.AppLog.EnumLogMode.RELEASE, "Mail via " & m_ServerIP & " failed: " & ex.Message & vbNewLine & ex.StackTrace)
        Finally
            If client IsNot Nothing Then client.Dispose()
            m_Subjects.Clear()
            m_Bodies.Clear()
        End Try
    End Sub

End Class
