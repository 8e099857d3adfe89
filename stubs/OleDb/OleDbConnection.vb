' Stand-in for System.Data.OleDb (Jet / Access engine): Mono's OleDb classes throw
' NotImplementedException, so this source-level replacement, compiled into the program, hands the
' work on to SQLite through Mono.Data.Sqlite. The SQLite database is the file named by
' "Data Source=" itself (the .mdb path). Access SQL is translated by JetSql. The database password
' is not checked. Only the members that General.OleDbCon calls are here.

Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbConnection
        Inherits DbConnection

        Private m_ConnectionString As String
        Private m_DataSource As String = ""
        Friend Inner As SqliteConnection

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return m_ConnectionString
            End Get
            Set(ByVal value As String)
                m_ConnectionString = value
                Dim builder As New DbConnectionStringBuilder()
                builder.ConnectionString = value
                Dim source As Object = Nothing
                If builder.TryGetValue("Data Source", source) Then m_DataSource = JetSql.LocalPath(CStr(source))
            End Set
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property DataSource As String
            Get
                Return m_DataSource
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return "04.00.0000"
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                If Inner Is Nothing Then Return ConnectionState.Closed
                Return ConnectionState.Open
            End Get
        End Property

        ''' <summary>
        ''' Opens the SQLite file; a missing file is an error as with Jet. The journal is the plain
        ''' rollback journal, so the database is the one file alone (compaction replaces it); a
        ''' database locked by another connection is waited for up to the command timeout.
        ''' </summary>
        Public Overrides Sub Open()
            If Inner IsNot Nothing Then Throw New InvalidOperationException("The connection is already open.")
            If Not IO.File.Exists(m_DataSource) Then Throw New IO.FileNotFoundException("Could not find file '" & m_DataSource & "'.", m_DataSource)
            JetSql.RegisterFunctions()
            Dim con As New SqliteConnection("Data Source=" & m_DataSource & ";Version=3;FailIfMissing=True;Journal Mode=Delete;Default Timeout=30")
            con.Open()
            Try
                Using cmd As New SqliteCommand("PRAGMA busy_timeout=30000", con)
                    cmd.ExecuteNonQuery()
                End Using
            Catch
                con.Close()
                Throw
            End Try
            Inner = con
        End Sub

        Public Overrides Sub Close()
            If Inner Is Nothing Then Return
            Inner.Close()
            Inner = Nothing
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub

        Public Shadows Function BeginTransaction() As OleDbTransaction
            Return New OleDbTransaction(Me, Nothing)
        End Function

        Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
            Return BeginTransaction()
        End Function

        Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
            Throw New NotSupportedException()
        End Sub

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New OleDbCommand("", Me)
        End Function

        ''' <summary>
        ''' Runs one statement of the stand-in's own (transaction control) on this connection.
        ''' </summary>
        Friend Sub Run(ByVal sql As String)
            Using cmd As New SqliteCommand(sql, Inner)
                cmd.ExecuteNonQuery()
            End Using
        End Sub

    End Class

End Namespace
