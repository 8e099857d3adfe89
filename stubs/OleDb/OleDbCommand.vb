' Stand-in for System.Data.OleDb.OleDbCommand (Jet): runs the command's Access SQL, translated by
' JetSql, on the SQLite connection behind its OleDbConnection; each run gets its own SQLite
' command, with the values of the OleDbParameters for the "?" placeholders. See
' OleDbConnection.vb.

Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbCommand
        Inherits DbCommand

        ' Holds the timeout that each run's SQLite command is given.
        Private m_Inner As New SqliteCommand()
        Private m_Parameters As New OleDbParameterCollection()
        Private m_CommandText As String = ""
        Private m_Connection As OleDbConnection
        Private m_Transaction As OleDbTransaction

        Public Sub New()
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            m_CommandText = cmdText
            m_Connection = connection
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection, ByVal transaction As OleDbTransaction)
            Me.New(cmdText, connection)
            m_Transaction = transaction
        End Sub

        Public Overrides Property CommandText As String
            Get
                Return m_CommandText
            End Get
            Set(ByVal value As String)
                m_CommandText = value
            End Set
        End Property

        Public Overrides Property CommandTimeout As Integer
            Get
                Return m_Inner.CommandTimeout
            End Get
            Set(ByVal value As Integer)
                m_Inner.CommandTimeout = value
            End Set
        End Property

        Public Overrides Property CommandType As CommandType
            Get
                Return CommandType.Text
            End Get
            Set(ByVal value As CommandType)
                ' Only CommandType.Text is accepted here; the real OleDbCommand also takes
                ' StoredProcedure and TableDirect.
                If value <> CommandType.Text Then Throw New NotSupportedException()
            End Set
        End Property

        Public Shadows Property Connection As OleDbConnection
            Get
                Return m_Connection
            End Get
            Set(ByVal value As OleDbConnection)
                m_Connection = value
            End Set
        End Property

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return m_Connection
            End Get
            Set(ByVal value As DbConnection)
                m_Connection = CType(value, OleDbConnection)
            End Set
        End Property

        ''' <summary>
        ''' Kept as Jet wants it; SQLite needs no more than the connection, since the transaction
        ''' is the state of the connection itself.
        ''' </summary>
        Public Shadows Property Transaction As OleDbTransaction
            Get
                Return m_Transaction
            End Get
            Set(ByVal value As OleDbTransaction)
                m_Transaction = value
            End Set
        End Property

        Protected Overrides Property DbTransaction As DbTransaction
            Get
                Return m_Transaction
            End Get
            Set(ByVal value As DbTransaction)
                m_Transaction = CType(value, OleDbTransaction)
            End Set
        End Property

        Public Shadows ReadOnly Property Parameters As OleDbParameterCollection
            Get
                Return m_Parameters
            End Get
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return m_Parameters
            End Get
        End Property

        Public Overrides Property DesignTimeVisible As Boolean

        Public Overrides Property UpdatedRowSource As UpdateRowSource

        Public Overrides Sub Cancel()
        End Sub

        ''' <summary>
        ''' Prepare does nothing in this stub, while the real OleDbCommand prepares the statement on
        ''' the data source and throws if the connection is not open.
        ''' </summary>
        Public Overrides Sub Prepare()
        End Sub

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return New OleDbParameter()
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Using cmd As SqliteCommand = Prepared()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>
        ''' The first column of the first row, DBNull.Value for NULL, Nothing when there is no row.
        ''' </summary>
        Public Overrides Function ExecuteScalar() As Object
            Using reader As OleDbDataReader = ExecuteReader()
                If reader.Read() Then Return reader.GetValue(0)
                Return Nothing
            End Using
        End Function

        Public Shadows Function ExecuteReader() As OleDbDataReader
            Using cmd As SqliteCommand = Prepared()
                Using reader As SqliteDataReader = cmd.ExecuteReader()
                    Return New OleDbDataReader(reader)
                End Using
            End Using
        End Function

        Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
            ' The behavior argument is ignored, so flags such as CloseConnection or SingleRow have
            ' no effect here, unlike in the real OleDbCommand.
            Return ExecuteReader()
        End Function

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then m_Inner.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        Private Function Prepared() As SqliteCommand
            If m_Connection Is Nothing OrElse m_Connection.Inner Is Nothing Then Throw New InvalidOperationException("ExecuteReader requires an open and available Connection.")
            ' The Transaction property is not checked here; the real OleDbCommand throws when the
            ' connection has a pending transaction that the command was not given.
            Dim cmd As New SqliteCommand(JetSql.Translate(m_CommandText), m_Connection.Inner)
            cmd.CommandTimeout = m_Inner.CommandTimeout
            For Each parameter As OleDbParameter In m_Parameters
                Dim value As New SqliteParameter()
                value.Value = parameter.StoredValue()
                cmd.Parameters.Add(value)
            Next
            Return cmd
        End Function

    End Class

End Namespace
