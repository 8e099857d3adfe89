Option Explicit On

Imports System.IO
Imports System.Text

Namespace General

    ''' <summary>
    ''' The program's log file: one file a day, StartupDirectory\log\SDM-PC3&lt;yyyyMMdd&gt;.log, the
    ''' file that frmMain.WriteLogList also appends the log list to. A line is written when its
    ''' mode is at or below Mode: RELEASE lines always, DEBUG lines only in debug mode (Ctrl+D).
    ''' </summary>
    Public Class AppLog

        Public Enum EnumLogMode
            ERR = 0
            IMPORTANT = 1
            WARNING = 2
            RELEASE = 3
            STANDARD = 4
            INFO = 5
            DEBUG = 6
            DETAIL = 7
        End Enum

        Public Mode As EnumLogMode = EnumLogMode.RELEASE

        ''' <summary>Makes the log folder, which the writers of the log files expect to exist.</summary>
        Public Sub New()
            Directory.CreateDirectory(Path.Combine(StartupDirectory, "log"))
        End Sub

        Public Sub WriteLine(ByVal logMode As EnumLogMode, ByVal message As String)
            If logMode > Mode Then
                Return
            End If
            ' The same interned literal that WriteLogList locks, so the two never hold the file
            ' open at once.
            SyncLock ("WriteLogList")
                Try
                    Dim fileName As String = StartupDirectory & "\log\SDM-PC3" & Format(Now, "s").Substring(0, 10).Replace("-", "") & ".log"
                    Using writer As New StreamWriter(fileName, True, Encoding.Default)
                        writer.WriteLine(Format(Now, "G") & " [" & logMode.ToString() & "] " & message)
                    End Using
                Catch ex As Exception
                End Try
            End SyncLock
        End Sub

    End Class

End Namespace
