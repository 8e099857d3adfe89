' Stand-in for System.Data.OleDb.OleDbParameter and OleDbParameterCollection (Jet): the values
' for a command's "?" placeholders, filled in order. OleDbCommand hands each one to SQLite in the
' form JetSql gives the same value written as a literal: a Date as 'yyyy-MM-dd HH:mm:ss' text
' (as #date#), a Boolean as -1 / 0 (as True / False), a Single, Double or Decimal as the number
' its text names (a whole number as an integer, as SQLite reads a literal), Nothing as NULL.
' See OleDbConnection.vb.

Imports System.Data.Common
Imports System.Globalization

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbParameter
        Inherits DbParameter

        Public Sub New()
        End Sub

        Public Sub New(ByVal name As String, ByVal value As Object)
            ParameterName = name
            Me.Value = value
        End Sub

        ''' <summary>
        ''' DbType here is a plain property that keeps what was set (AnsiString by default). In
        ''' System.Data.OleDb, DbType is inferred from Value until it is set, and ResetDbType, which
        ''' has an empty body here, makes it follow Value again.
        ''' </summary>
        Public Overrides Property DbType As DbType
        Public Overrides Property Direction As ParameterDirection = ParameterDirection.Input
        Public Overrides Property IsNullable As Boolean
        Public Overrides Property ParameterName As String = ""
        Public Overrides Property Size As Integer
        Public Overrides Property SourceColumn As String = ""
        Public Overrides Property SourceColumnNullMapping As Boolean
        Public Overrides Property SourceVersion As DataRowVersion = DataRowVersion.Current
        Public Overrides Property Value As Object

        Public Overrides Sub ResetDbType()
        End Sub

        ''' <summary>
        ''' The value as the database stores it (see the top of this file).
        ''' </summary>
        Friend Function StoredValue() As Object
            If Value Is Nothing OrElse Value Is DBNull.Value Then Return DBNull.Value
            If TypeOf Value Is Date Then Return CDate(Value).ToString(JetSql.DateStoreFormat, CultureInfo.InvariantCulture)
            If TypeOf Value Is Boolean Then Return If(CBool(Value), -1, 0)
            If TypeOf Value Is Single OrElse TypeOf Value Is Double OrElse TypeOf Value Is Decimal Then
                Dim text As String = Convert.ToString(Value, CultureInfo.InvariantCulture)
                Dim whole As Long
                If Long.TryParse(text, NumberStyles.AllowLeadingSign, CultureInfo.InvariantCulture, whole) Then Return whole
                Return Double.Parse(text, CultureInfo.InvariantCulture)
            End If
            Return Value
        End Function

    End Class

    Public NotInheritable Class OleDbParameterCollection
        Inherits DbParameterCollection

        Private ReadOnly m_List As New List(Of OleDbParameter)

        Friend Sub New()
        End Sub

        ''' <summary>
        ''' Both Add overloads accept Nothing, and a parameter already held by another collection,
        ''' without complaint. System.Data.OleDb throws ArgumentNullException or ArgumentException
        ''' in those cases.
        ''' </summary>
        Public Overloads Function Add(ByVal value As OleDbParameter) As OleDbParameter
            m_List.Add(value)
            Return value
        End Function

        Public Overloads Overrides Function Add(ByVal value As Object) As Integer
            m_List.Add(CType(value, OleDbParameter))
            Return m_List.Count - 1
        End Function

        Public Overrides Sub AddRange(ByVal values As Array)
            For Each value As Object In values
                Add(value)
            Next
        End Sub

        Public Overrides ReadOnly Property Count As Integer
            Get
                Return m_List.Count
            End Get
        End Property

        Public Overrides ReadOnly Property SyncRoot As Object
            Get
                Return m_List
            End Get
        End Property

        Public Overrides Sub Clear()
            m_List.Clear()
        End Sub

        Public Overloads Overrides Function Contains(ByVal value As Object) As Boolean
            Return m_List.Contains(TryCast(value, OleDbParameter))
        End Function

        Public Overloads Overrides Function Contains(ByVal value As String) As Boolean
            Return IndexOf(value) >= 0
        End Function

        Public Overrides Sub CopyTo(ByVal array As Array, ByVal index As Integer)
            CType(m_List, ICollection).CopyTo(array, index)
        End Sub

        Public Overrides Function GetEnumerator() As IEnumerator
            Return m_List.GetEnumerator()
        End Function

        Public Overloads Overrides Function IndexOf(ByVal value As Object) As Integer
            Return m_List.IndexOf(TryCast(value, OleDbParameter))
        End Function

        Public Overloads Overrides Function IndexOf(ByVal parameterName As String) As Integer
            Return m_List.FindIndex(Function(p) String.Equals(p.ParameterName, parameterName, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Overrides Sub Insert(ByVal index As Integer, ByVal value As Object)
            m_List.Insert(index, CType(value, OleDbParameter))
        End Sub

        Public Overrides Sub Remove(ByVal value As Object)
            m_List.Remove(CType(value, OleDbParameter))
        End Sub

        Public Overloads Overrides Sub RemoveAt(ByVal index As Integer)
            m_List.RemoveAt(index)
        End Sub

        Public Overloads Overrides Sub RemoveAt(ByVal parameterName As String)
            m_List.RemoveAt(IndexOf(parameterName))
        End Sub

        Protected Overloads Overrides Function GetParameter(ByVal index As Integer) As DbParameter
            Return m_List(index)
        End Function

        Protected Overloads Overrides Function GetParameter(ByVal parameterName As String) As DbParameter
            Return m_List(IndexOf(parameterName))
        End Function

        Protected Overloads Overrides Sub SetParameter(ByVal index As Integer, ByVal value As DbParameter)
            m_List(index) = CType(value, OleDbParameter)
        End Sub

        Protected Overloads Overrides Sub SetParameter(ByVal parameterName As String, ByVal value As DbParameter)
            m_List(IndexOf(parameterName)) = CType(value, OleDbParameter)
        End Sub

    End Class

End Namespace
