' Stand-in for System.Data.OleDb.OleDbDataReader (Jet): reads the rows of an SQLite statement.
' Values come back typed by the declared column types of the schema (DATETIME as Date, YESNO as
' Boolean, numbers as numbers, NULL as DBNull.Value); column names are found in any case.
' See OleDbConnection.vb.

Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbDataReader
        Inherits DbDataReader

        Private m_Inner As SqliteDataReader
        Private m_Command As SqliteCommand
        Private m_Connection As OleDbConnection

        Friend Sub New(ByVal inner As SqliteDataReader, ByVal command As SqliteCommand, ByVal connection As OleDbConnection)
            m_Inner = inner
            m_Command = command
            m_Connection = connection
            SyncLock connection.OpenReaders
                connection.OpenReaders.Add(Me)
            End SyncLock
        End Sub

        Public Overrides Function Read() As Boolean
            Return m_Inner.Read()
        End Function

        ''' <summary>
        ''' A date column that holds text other than the form the stand-in writes is read as the
        ''' date that text names (as Jet would have stored it), or else as the text. A computed
        ''' column (MAX(date), no declared type) holding a date in the stored form is a Date, as
        ''' with Jet.
        ''' </summary>
        Public Overrides Function GetValue(ByVal ordinal As Integer) As Object
            Dim result As Object
            Dim value As Date
            Try
                result = m_Inner.GetValue(ordinal)
            Catch ex As FormatException
                Dim text As String = m_Inner.GetString(ordinal)
                If Date.TryParse(text, value) Then Return value
                Return text
            End Try
            If TypeOf result Is String AndAlso CStr(result).Length = JetSql.DateStoreFormat.Length AndAlso
               String.IsNullOrEmpty(m_Inner.GetDataTypeName(ordinal)) AndAlso
               Date.TryParseExact(CStr(result), JetSql.DateStoreFormat, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, value) Then
                Return value
            End If
            Return result
        End Function

        Public Overrides Function GetValues(ByVal values() As Object) As Integer
            Dim count As Integer = Math.Min(values.Length, FieldCount)
            For i As Integer = 0 To count - 1
                values(i) = GetValue(i)
            Next
            Return count
        End Function

        Public Overrides Function GetOrdinal(ByVal name As String) As Integer
            For i As Integer = 0 To FieldCount - 1
                If String.Equals(GetName(i), name, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Throw New IndexOutOfRangeException(name)
        End Function

        Public Overrides Function GetName(ByVal ordinal As Integer) As String
            Return m_Inner.GetName(ordinal)
        End Function

        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return m_Inner.FieldCount
            End Get
        End Property

        Public Overrides Function IsDBNull(ByVal ordinal As Integer) As Boolean
            Return m_Inner.IsDBNull(ordinal)
        End Function

        Default Public Overloads Overrides ReadOnly Property Item(ByVal ordinal As Integer) As Object
            Get
                Return GetValue(ordinal)
            End Get
        End Property

        Default Public Overloads Overrides ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return GetValue(GetOrdinal(name))
            End Get
        End Property

        ''' <summary>
        ''' Closes the rows and the SQLite command behind them, so the connection can close.
        ''' </summary>
        Public Overrides Sub Close()
            If m_Inner.IsClosed Then Return
            m_Inner.Close()
            m_Command.Dispose()
            SyncLock m_Connection.OpenReaders
                m_Connection.OpenReaders.Remove(Me)
            End SyncLock
        End Sub

        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return m_Inner.IsClosed
            End Get
        End Property

        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return m_Inner.HasRows
            End Get
        End Property

        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return 0
            End Get
        End Property

        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return m_Inner.RecordsAffected
            End Get
        End Property

        Public Overrides Function NextResult() As Boolean
            Return m_Inner.NextResult()
        End Function

        Public Overrides Function GetSchemaTable() As DataTable
            Return m_Inner.GetSchemaTable()
        End Function

        Public Overrides Function GetEnumerator() As IEnumerator
            Return New DbEnumerator(Me)
        End Function

        Public Overrides Function GetFieldType(ByVal ordinal As Integer) As Type
            Return m_Inner.GetFieldType(ordinal)
        End Function

        Public Overrides Function GetDataTypeName(ByVal ordinal As Integer) As String
            Return m_Inner.GetDataTypeName(ordinal)
        End Function

        Public Overrides Function GetBoolean(ByVal ordinal As Integer) As Boolean
            Return CBool(GetValue(ordinal))
        End Function

        Public Overrides Function GetByte(ByVal ordinal As Integer) As Byte
            Return CByte(GetValue(ordinal))
        End Function

        Public Overrides Function GetBytes(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Byte, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Return m_Inner.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetChar(ByVal ordinal As Integer) As Char
            Return CChar(GetValue(ordinal))
        End Function

        Public Overrides Function GetChars(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Char, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Return m_Inner.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetDateTime(ByVal ordinal As Integer) As Date
            Return CDate(GetValue(ordinal))
        End Function

        Public Overrides Function GetDecimal(ByVal ordinal As Integer) As Decimal
            Return CDec(GetValue(ordinal))
        End Function

        Public Overrides Function GetDouble(ByVal ordinal As Integer) As Double
            Return CDbl(GetValue(ordinal))
        End Function

        Public Overrides Function GetFloat(ByVal ordinal As Integer) As Single
            Return CSng(GetValue(ordinal))
        End Function

        Public Overrides Function GetGuid(ByVal ordinal As Integer) As Guid
            Return m_Inner.GetGuid(ordinal)
        End Function

        Public Overrides Function GetInt16(ByVal ordinal As Integer) As Short
            Return CShort(GetValue(ordinal))
        End Function

        Public Overrides Function GetInt32(ByVal ordinal As Integer) As Integer
            Return CInt(GetValue(ordinal))
        End Function

        Public Overrides Function GetInt64(ByVal ordinal As Integer) As Long
            Return CLng(GetValue(ordinal))
        End Function

        Public Overrides Function GetString(ByVal ordinal As Integer) As String
            Return CStr(GetValue(ordinal))
        End Function

    End Class

End Namespace
