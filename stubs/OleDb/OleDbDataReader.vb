' Stand-in for System.Data.OleDb.OleDbDataReader (Jet): the rows of an SQLite statement, read in
' full when the command runs, so that no SQLite lock is held while the caller walks them (several
' readers open at once, writes on other connections meanwhile). Values come back typed by the
' declared column types of the schema (DATETIME as Date, YESNO as Boolean, numbers as numbers,
' NULL as DBNull.Value); column names are found in any case. See OleDbConnection.vb.

Imports System.Data.Common
Imports System.Globalization
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbDataReader
        Inherits DbDataReader

        Private m_Names() As String
        Private m_TypeNames() As String
        Private m_Rows As New List(Of Object())
        Private m_Row As Integer = -1
        Private m_Closed As Boolean
        Private m_RecordsAffected As Integer

        Friend Sub New(ByVal inner As SqliteDataReader)
            Dim count As Integer = inner.FieldCount
            ReDim m_Names(count - 1)
            ReDim m_TypeNames(count - 1)
            For i As Integer = 0 To count - 1
                m_Names(i) = inner.GetName(i)
                m_TypeNames(i) = inner.GetDataTypeName(i)
            Next
            While inner.Read()
                Dim row(count - 1) As Object
                For i As Integer = 0 To count - 1
                    row(i) = ValueOf(inner, i)
                Next
                m_Rows.Add(row)
            End While
            m_RecordsAffected = inner.RecordsAffected
        End Sub

        ''' <summary>
        ''' A date column that holds text other than the form the stand-in writes is read as the
        ''' date that text names (as Jet would have stored it), or else as the text. A computed
        ''' column (MAX(date), no declared type) holding a date in the stored form is a Date, as
        ''' with Jet.
        ''' </summary>
        Private Function ValueOf(ByVal inner As SqliteDataReader, ByVal ordinal As Integer) As Object
            Dim result As Object
            Dim value As Date
            Try
                result = inner.GetValue(ordinal)
            Catch ex As FormatException
                Dim text As String = inner.GetString(ordinal)
                If Date.TryParse(text, value) Then Return value
                Return text
            End Try
            If TypeOf result Is String AndAlso CStr(result).Length = JetSql.DateStoreFormat.Length AndAlso
               String.IsNullOrEmpty(m_TypeNames(ordinal)) AndAlso
               Date.TryParseExact(CStr(result), JetSql.DateStoreFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, value) Then
                Return value
            End If
            Return result
        End Function

        Public Overrides Function Read() As Boolean
            If m_Closed Then Throw New InvalidOperationException("The reader is closed.")
            If m_Row < m_Rows.Count Then m_Row += 1
            Return m_Row < m_Rows.Count
        End Function

        Public Overrides Function GetValue(ByVal ordinal As Integer) As Object
            If m_Closed Then Throw New InvalidOperationException("The reader is closed.")
            If m_Row < 0 OrElse m_Row >= m_Rows.Count Then Throw New InvalidOperationException("No data exists for the row/column.")
            Return m_Rows(m_Row)(ordinal)
        End Function

        Public Overrides Function GetValues(ByVal values() As Object) As Integer
            Dim count As Integer = Math.Min(values.Length, FieldCount)
            For i As Integer = 0 To count - 1
                values(i) = GetValue(i)
            Next
            Return count
        End Function

        Public Overrides Function GetOrdinal(ByVal name As String) As Integer
            For i As Integer = 0 To m_Names.Length - 1
                If String.Equals(m_Names(i), name, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Throw New IndexOutOfRangeException(name)
        End Function

        Public Overrides Function GetName(ByVal ordinal As Integer) As String
            Return m_Names(ordinal)
        End Function

        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return m_Names.Length
            End Get
        End Property

        Public Overrides Function IsDBNull(ByVal ordinal As Integer) As Boolean
            Return GetValue(ordinal) Is DBNull.Value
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

        Public Overrides Sub Close()
            ' Close only marks the reader as closed. Because the command ignores CommandBehavior,
            ' no connection is ever closed with it, whereas the real reader closes it under
            ' CloseConnection.
            m_Closed = True
        End Sub

        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return m_Closed
            End Get
        End Property

        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return m_Rows.Count > 0
            End Get
        End Property

        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return 0
            End Get
        End Property

        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return m_RecordsAffected
            End Get
        End Property

        Public Overrides Function NextResult() As Boolean
            Return False
        End Function

        Public Overrides Function GetSchemaTable() As DataTable
            ' Unlike the real reader, this stub gives no schema table and always throws.
            Throw New NotSupportedException()
        End Function

        Public Overrides Function GetEnumerator() As IEnumerator
            Return New DbEnumerator(Me)
        End Function

        Public Overrides Function GetFieldType(ByVal ordinal As Integer) As Type
            ' The type comes from the first non-null value in the buffered rows, and Object when
            ' every row is null or there are no rows. The real reader reports the column's
            ' declared provider type.
            For Each row As Object() In m_Rows
                If row(ordinal) IsNot DBNull.Value Then Return row(ordinal).GetType()
            Next
            Return GetType(Object)
        End Function

        Public Overrides Function GetDataTypeName(ByVal ordinal As Integer) As String
            Return m_TypeNames(ordinal)
        End Function

        Public Overrides Function GetBoolean(ByVal ordinal As Integer) As Boolean
            ' These getters convert the value with VB conversions such as CBool, CInt and CStr.
            ' The real OleDbDataReader does no conversion and throws InvalidCastException when the
            ' stored type differs.
            Return CBool(GetValue(ordinal))
        End Function

        Public Overrides Function GetByte(ByVal ordinal As Integer) As Byte
            Return CByte(GetValue(ordinal))
        End Function

        Public Overrides Function GetBytes(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Byte, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Dim data() As Byte = CType(GetValue(ordinal), Byte())
            If buffer Is Nothing Then Return data.Length
            Dim count As Integer = CInt(Math.Max(0, Math.Min(length, data.Length - dataOffset)))
            Array.Copy(data, dataOffset, buffer, bufferOffset, count)
            Return count
        End Function

        Public Overrides Function GetChar(ByVal ordinal As Integer) As Char
            Return CChar(GetValue(ordinal))
        End Function

        Public Overrides Function GetChars(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Char, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Dim data As String = CStr(GetValue(ordinal))
            If buffer Is Nothing Then Return data.Length
            Dim count As Integer = CInt(Math.Max(0, Math.Min(length, data.Length - dataOffset)))
            data.CopyTo(CInt(dataOffset), buffer, bufferOffset, count)
            Return count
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
            Return CType(GetValue(ordinal), Guid)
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
