' Stand-in for System.Data.OleDb.OleDbTransaction (Jet): the outer transaction is an SQLite
' BEGIN IMMEDIATE ... COMMIT/ROLLBACK; a nested one (Begin) is a SAVEPOINT inside it.
' See OleDbConnection.vb.

Imports System.Data.Common

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbTransaction
        Inherits DbTransaction

        Private Shared s_SavepointCount As Integer
        Private m_Connection As OleDbConnection
        Private m_Savepoint As String
        Private m_Done As Boolean

        ''' <summary>
        ''' With no parent this starts a transaction on the connection, else a nested one. The
        ''' outer one takes the write lock at once, so two connections writing at the same time
        ''' wait for each other instead of failing halfway.
        ''' </summary>
        Friend Sub New(ByVal connection As OleDbConnection, ByVal parent As OleDbTransaction)
            m_Connection = connection
            If parent Is Nothing Then
                connection.Run("BEGIN IMMEDIATE")
            Else
                m_Savepoint = "SP" & Threading.Interlocked.Increment(s_SavepointCount)
                connection.Run("SAVEPOINT " & m_Savepoint)
            End If
        End Sub

        ''' <summary>
        ''' Starts a nested transaction inside this one.
        ''' </summary>
        Public Function Begin() As OleDbTransaction
            Return New OleDbTransaction(m_Connection, Me)
        End Function

        Public Shadows ReadOnly Property Connection As OleDbConnection
            Get
                Return m_Connection
            End Get
        End Property

        Protected Overrides ReadOnly Property DbConnection As DbConnection
            Get
                Return m_Connection
            End Get
        End Property

        Public Overrides ReadOnly Property IsolationLevel As IsolationLevel
            Get
                Return IsolationLevel.Serializable
            End Get
        End Property

        Public Overrides Sub Commit()
            If m_Done Then Throw New InvalidOperationException("The transaction has already been committed or rolled back.")
            m_Done = True
            If m_Savepoint Is Nothing Then
                m_Connection.Run("COMMIT")
            Else
                m_Connection.Run("RELEASE " & m_Savepoint)
            End If
        End Sub

        Public Overrides Sub Rollback()
            If m_Done Then Throw New InvalidOperationException("The transaction has already been committed or rolled back.")
            m_Done = True
            If m_Savepoint Is Nothing Then
                m_Connection.Run("ROLLBACK")
            Else
                m_Connection.Run("ROLLBACK TO " & m_Savepoint & "; RELEASE " & m_Savepoint)
            End If
        End Sub

    End Class

End Namespace
