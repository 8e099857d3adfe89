Option Explicit On

Imports System.Data.OleDb
Imports System.Globalization
Imports System.IO

Namespace General

    ''' <summary>
    ''' One connection to a Jet database (.mdb), opened in the constructor and closed by Disconnect.
    ''' SQL comes in as text, with values either written into it or, in the overloads taking
    ''' values, given for its "?" placeholders in order. An outer transaction (BeginTrans) can
    ''' hold nested ones (Begin), so a part that fails is rolled back alone while the outer
    ''' transaction keeps the parts that succeeded. Errors are not caught here; they reach the
    ''' caller.
    ''' </summary>
    Public Class OleDbCon

        ''' <summary>
        ''' Imported by frmLog.HistoryTree.vb; nothing is used from it.
        ''' </summary>
        Public Class OleDbUtil
        End Class

        Private m_Connection As OleDbConnection
        Private m_Transaction As OleDbTransaction
        Private m_SubTransactions As New Stack(Of OleDbTransaction)

        ''' <summary>
        ''' Opens the database. A file that cannot be opened (locked by another user) is tried again
        ''' after waitTime milliseconds, up to retryCount more times; the last failure, or a missing
        ''' file, reaches the caller.
        ''' </summary>
        Public Sub New(ByVal dbPath As String, Optional ByVal password As String = "", Optional ByVal waitTime As Integer = 1000, Optional ByVal retryCount As Integer = 10)
            m_Connection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & dbPath & ";Jet OLEDB:Database Password=" & password)
            Dim i As Integer = 0
            Do
                Try
                    m_Connection.Open()
                    Exit Do
                Catch ex As Exception When i < retryCount AndAlso Not TypeOf ex Is FileNotFoundException
                    i += 1
                    Threading.Thread.Sleep(waitTime)
                End Try
            Loop
        End Sub

        ''' <summary>
        ''' Creates the database when its file does not exist yet: an empty file, then the
        ''' statements of the schema file. Statements end with ";" at the end of a line; lines
        ''' starting with "--" are comments. On an error the new file is removed again.
        ''' </summary>
        Public Shared Sub CreateIfMissing(ByVal path As String, ByVal schemaFile As String)
            If File.Exists(path) Then Return

            Dim folder As String = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(path))
            If Not Directory.Exists(folder) Then Directory.CreateDirectory(folder)
            File.Create(path).Close()

            Dim statement As New System.Text.StringBuilder
            Dim con As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & path)
            Try
                con.Open()
                Dim trans As OleDbTransaction = con.BeginTransaction()
                For Each line As String In File.ReadAllLines(schemaFile)
                    If line.Trim().StartsWith("--") Then Continue For
                    statement.AppendLine(line)
                    If line.TrimEnd().EndsWith(";") Then
                        Using cmd As New OleDbCommand(statement.ToString(), con, trans)
                            cmd.ExecuteNonQuery()
                        End Using
                        statement.Length = 0
                    End If
                Next
                trans.Commit()
            Catch
                con.Close()
                File.Delete(path)
                Throw
            End Try
            con.Close()
        End Sub

        ''' <summary>
        ''' Runs an INSERT, UPDATE or DELETE and returns the number of rows it touched.
        ''' </summary>
        Public Function ExecuteSql(ByVal sql As String) As Integer
            Using cmd As New OleDbCommand(sql, m_Connection, CurrentTransaction())
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>
        ''' As ExecuteSql, with values for the "?" placeholders of sql, in order.
        ''' </summary>
        Public Function ExecuteSql(ByVal sql As String, ByVal ParamArray values() As Object) As Integer
            Using cmd As OleDbCommand = NewCommand(sql, values)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>
        ''' Runs a SELECT and returns its reader; the caller closes it.
        ''' </summary>
        Public Function SelectSql(ByVal sql As String) As OleDbDataReader
            Dim cmd As New OleDbCommand(sql, m_Connection, CurrentTransaction())
            Return cmd.ExecuteReader()
        End Function

        ''' <summary>
        ''' As SelectSql, with values for the "?" placeholders of sql, in order.
        ''' </summary>
        Public Function SelectSql(ByVal sql As String, ByVal ParamArray values() As Object) As OleDbDataReader
            Return NewCommand(sql, values).ExecuteReader()
        End Function

        ''' <summary>
        ''' Returns the first column of the first row: DBNull.Value for NULL, Nothing when there is
        ''' no row.
        ''' </summary>
        Public Function SelectSqlScalar(ByVal sql As String) As Object
            Using cmd As New OleDbCommand(sql, m_Connection, CurrentTransaction())
                Return cmd.ExecuteScalar()
            End Using
        End Function

        ''' <summary>
        ''' As SelectSqlScalar, with values for the "?" placeholders of sql, in order.
        ''' </summary>
        Public Function SelectSqlScalar(ByVal sql As String, ByVal ParamArray values() As Object) As Object
            Using cmd As OleDbCommand = NewCommand(sql, values)
                Return cmd.ExecuteScalar()
            End Using
        End Function

        Public Sub BeginTrans()
            m_Transaction = m_Connection.BeginTransaction()
        End Sub

        ''' <summary>
        ''' Commits the outer transaction, with whatever nested ones are still open.
        ''' </summary>
        Public Sub CommitTrans()
            While m_SubTransactions.Count > 0
                m_SubTransactions.Pop().Commit()
            End While
            If m_Transaction Is Nothing Then Return
            m_Transaction.Commit()
            m_Transaction = Nothing
        End Sub

        ''' <summary>
        ''' Rolls back the outer transaction. Catch blocks call it also when none is open; then it
        ''' does nothing.
        ''' </summary>
        Public Sub RollbackTrans()
            While m_SubTransactions.Count > 0
                m_SubTransactions.Pop().Rollback()
            End While
            If m_Transaction Is Nothing Then Return
            m_Transaction.Rollback()
            m_Transaction = Nothing
        End Sub

        ''' <summary>
        ''' Opens a nested transaction inside the innermost open one.
        ''' </summary>
        Public Sub Begin()
            Dim parent As OleDbTransaction = CurrentTransaction()
            If parent Is Nothing Then
                m_SubTransactions.Push(m_Connection.BeginTransaction())
            Else
                m_SubTransactions.Push(parent.Begin())
            End If
        End Sub

        ''' <summary>
        ''' Commits the innermost nested transaction into the one around it.
        ''' </summary>
        Public Sub CommitSubTrans()
            If m_SubTransactions.Count = 0 Then Return
            m_SubTransactions.Pop().Commit()
        End Sub

        ''' <summary>
        ''' Rolls back the innermost nested transaction; with none open it does nothing.
        ''' </summary>
        Public Sub RollbackSubTrans()
            If m_SubTransactions.Count = 0 Then Return
            m_SubTransactions.Pop().Rollback()
        End Sub

        ''' <summary>
        ''' Closes the connection. A transaction still open is rolled back.
        ''' </summary>
        Public Sub Disconnect()
            If m_Connection Is Nothing Then Return
            Try
                RollbackTrans()
            Catch
            End Try
            m_Connection.Close()
            m_Connection = Nothing
        End Sub

        ''' <summary>
        ''' Turns a value into a Jet SQL literal: strings quoted with embedded quotes doubled (a
        ''' string that is Nothing as ''), dates as #yyyy-MM-dd HH:mm:ss#, numbers with a decimal
        ''' point, Booleans as True/False, DBNull as NULL. Any other value (a structure) is
        ''' written as its text.
        ''' </summary>
        Public Function Val2SqlStr(ByVal value As Object) As String
            If value Is Nothing Then Return "''"
            If value Is DBNull.Value Then Return "NULL"
            Select Case Type.GetTypeCode(value.GetType())
                Case TypeCode.DateTime
                    Return "#" & CDate(value).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "#"
                Case TypeCode.Boolean
                    Return IIf(CBool(value), "True", "False")
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                     TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    Return Convert.ToString(value, CultureInfo.InvariantCulture)
                Case Else
                    Return "'" & Replace(value.ToString(), "'", "''") & "'"
            End Select
        End Function

        ''' <summary>
        ''' A command in the current transaction with one parameter per value. As in Val2SqlStr, a
        ''' value that is Nothing (a string not set) is '' and DBNull is NULL.
        ''' </summary>
        Private Function NewCommand(ByVal sql As String, ByVal values() As Object) As OleDbCommand
            Dim cmd As New OleDbCommand(sql, m_Connection, CurrentTransaction())
            For Each value As Object In values
                cmd.Parameters.Add(New OleDbParameter("?", If(value, "")))
            Next
            Return cmd
        End Function

        Private Function CurrentTransaction() As OleDbTransaction
            If m_SubTransactions.Count > 0 Then Return m_SubTransactions.Peek()
            Return m_Transaction
        End Function

    End Class

End Namespace
