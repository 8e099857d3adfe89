' Stand-in for the Jet SQL dialect, part of the System.Data.OleDb stand-in (see
' OleDbConnection.vb): turns the Access SQL that the program sends into SQL that SQLite runs the
' same way, and gives SQLite Jet's FORMAT function.
'   #date#            -> 'yyyy-MM-dd HH:mm:ss' (the form dates are stored and compared in)
'   True / False      -> -1 / 0 (Jet's Yes/No values)
'   UNION (SELECT ..) -> UNION SELECT * FROM (SELECT ..), which SQLite accepts and which keeps
'                        the operand's own UNION/UNION ALL meaning
'   FORMAT(date, fmt) -> a registered function that reads Jet's format tokens
'   CREATE TABLE      -> text columns COLLATE NOCASE: Jet compares and sorts text without case

Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend NotInheritable Class JetSql

        Friend Const DateStoreFormat As String = "yyyy-MM-dd HH:mm:ss"

        ' Forms of #date# literals: ISO and year-first, then Jet's US month/day/year.
        Private Shared ReadOnly s_DateFormats() As String = {
            "yyyy-M-d H:m:s", "yyyy-M-d H:m", "yyyy-M-d", "yyyy-M-dTH:m:s",
            "yyyy/M/d H:m:s", "yyyy/M/d H:m", "yyyy/M/d",
            "M/d/yyyy H:m:s", "M/d/yyyy h:m:s tt", "M/d/yyyy H:m", "M/d/yyyy h:m tt", "M/d/yyyy"}

        Private Shared s_Registered As Boolean
        Private Shared ReadOnly s_Lock As New Object

        Private Sub New()
        End Sub

        Friend Shared Sub RegisterFunctions()
            SyncLock s_Lock
                If s_Registered Then Return
                SqliteFunction.RegisterFunction(GetType(JetFormatFunction))
                s_Registered = True
            End SyncLock
        End Sub

        ''' <summary>
        ''' A path written with Windows separators ("/opt/app\LogData.mdb") with this system's
        ''' separators, for SQLite, which opens the file itself without Mono's path mapping.
        ''' </summary>
        Friend Shared Function LocalPath(ByVal path As String) As String
            If IO.Path.DirectorySeparatorChar = "\"c Then Return path
            Return path.Replace("\"c, IO.Path.DirectorySeparatorChar)
        End Function

        Friend Shared Function Translate(ByVal sql As String) As String
            Dim out As New StringBuilder(sql.Length + 32)
            Dim n As Integer = sql.Length
            Dim i As Integer = 0
            Dim afterUnion As Boolean = False
            Dim createTable As Boolean = Regex.IsMatch(sql, "^\s*CREATE\s+TABLE\b", RegexOptions.IgnoreCase)

            ' A first UNION operand in parentheses: SELECT * FROM ( ... ) reads the same rows.
            If sql.TrimStart().StartsWith("(") AndAlso StartsWithWord(sql, sql.IndexOf("("c) + 1, "SELECT") Then
                out.Append("SELECT * FROM ")
            End If

            While i < n
                Dim c As Char = sql(i)
                If c = "'"c OrElse c = """"c Then
                    Dim j As Integer = EndOfQuoted(sql, i, c)
                    out.Append(sql, i, j - i)
                    i = j
                    afterUnion = False
                ElseIf c = "["c Then
                    Dim j As Integer = sql.IndexOf("]"c, i)
                    If j < 0 Then j = n - 1
                    out.Append(sql, i, j + 1 - i)
                    i = j + 1
                    afterUnion = False
                ElseIf c = "#"c Then
                    Dim j As Integer = sql.IndexOf("#"c, i + 1)
                    Dim value As Date
                    If j > 0 AndAlso TryParseDate(sql.Substring(i + 1, j - i - 1), value) Then
                        out.Append("'").Append(value.ToString(DateStoreFormat, CultureInfo.InvariantCulture)).Append("'")
                        i = j + 1
                    Else
                        out.Append(c)
                        i += 1
                    End If
                    afterUnion = False
                ElseIf Char.IsLetter(c) OrElse c = "_"c Then
                    Dim j As Integer = i
                    While j < n AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse sql(j) = "_"c)
                        j += 1
                    End While
                    Dim word As String = sql.Substring(i, j - i)
                    Dim qualified As Boolean = (i > 0 AndAlso sql(i - 1) = "."c)
                    Dim upper As String = word.ToUpperInvariant()
                    If createTable AndAlso (upper = "VARCHAR" OrElse upper = "CHAR" OrElse upper = "TEXT" OrElse upper = "LONGTEXT" OrElse upper = "MEMO") Then
                        Dim k As Integer = j
                        While k < n AndAlso Char.IsWhiteSpace(sql(k))
                            k += 1
                        End While
                        If k < n AndAlso sql(k) = "("c AndAlso sql.IndexOf(")"c, k) > 0 Then j = sql.IndexOf(")"c, k) + 1
                        word = sql.Substring(i, j - i) & " COLLATE NOCASE"
                    End If
                    Select Case upper
                        Case "TRUE"
                            out.Append(If(qualified, word, "-1"))
                            afterUnion = False
                        Case "FALSE"
                            out.Append(If(qualified, word, "0"))
                            afterUnion = False
                        Case "UNION"
                            out.Append(word)
                            afterUnion = True
                        Case "ALL"
                            out.Append(word)
                        Case Else
                            out.Append(word)
                            afterUnion = False
                    End Select
                    i = j
                ElseIf c = "("c AndAlso afterUnion AndAlso StartsWithWord(sql, i + 1, "SELECT") Then
                    out.Append("SELECT * FROM (")
                    i += 1
                    afterUnion = False
                Else
                    If Not Char.IsWhiteSpace(c) Then afterUnion = False
                    out.Append(c)
                    i += 1
                End If
            End While
            Return out.ToString()
        End Function

        ''' <summary>
        ''' Reads the text between # and # as Jet does: year first, or US month/day/year, with or
        ''' without a time; other forms in the current culture.
        ''' </summary>
        Friend Shared Function TryParseDate(ByVal text As String, ByRef value As Date) As Boolean
            text = text.Trim()
            If text = "" Then Return False
            If Date.TryParseExact(text, s_DateFormats, CultureInfo.InvariantCulture, DateTimeStyles.AllowInnerWhite, value) Then Return True
            Return Date.TryParse(text, CultureInfo.CurrentCulture, DateTimeStyles.None, value)
        End Function

        Private Shared Function EndOfQuoted(ByVal sql As String, ByVal start As Integer, ByVal quote As Char) As Integer
            Dim i As Integer = start + 1
            While i < sql.Length
                If sql(i) = quote Then
                    If i + 1 < sql.Length AndAlso sql(i + 1) = quote Then
                        i += 2
                        Continue While
                    End If
                    Return i + 1
                End If
                i += 1
            End While
            Return sql.Length
        End Function

        Private Shared Function StartsWithWord(ByVal sql As String, ByVal start As Integer, ByVal word As String) As Boolean
            Dim i As Integer = start
            While i < sql.Length AndAlso Char.IsWhiteSpace(sql(i))
                i += 1
            End While
            If String.Compare(sql, i, word, 0, word.Length, StringComparison.OrdinalIgnoreCase) <> 0 Then Return False
            Dim e As Integer = i + word.Length
            Return e >= sql.Length OrElse Not (Char.IsLetterOrDigit(sql(e)) OrElse sql(e) = "_"c)
        End Function

        ''' <summary>
        ''' Turns a Jet format (y, m, d, h, n, s; m after h is minutes; hh is the 24-hour clock)
        ''' into a .NET date format.
        ''' </summary>
        Friend Shared Function NetDateFormat(ByVal jetFormat As String) As String
            Dim out As New StringBuilder()
            Dim lastToken As Char = " "c
            Dim i As Integer = 0
            While i < jetFormat.Length
                Dim c As Char = Char.ToLowerInvariant(jetFormat(i))
                Dim j As Integer = i
                While j < jetFormat.Length AndAlso Char.ToLowerInvariant(jetFormat(j)) = c
                    j += 1
                End While
                Dim count As Integer = j - i
                Select Case c
                    Case "y"c
                        out.Append("y"c, count)
                    Case "d"c
                        out.Append("d"c, count)
                    Case "h"c
                        out.Append("H"c, count)
                    Case "n"c
                        out.Append("m"c, count)
                    Case "s"c
                        out.Append("s"c, count)
                    Case "m"c
                        out.Append(If(lastToken = "h"c, "m"c, "M"c), count)
                    Case Else
                        out.Append("\"c).Append(jetFormat(i))
                        If count > 1 Then j = i + 1
                End Select
                If Char.IsLetter(c) Then lastToken = c
                i = j
            End While
            Return out.ToString()
        End Function

    End Class

    ''' <summary>
    ''' Jet's FORMAT(value, format) for dates, as SQLite function FORMAT. A value that is no date
    ''' comes back as it is.
    ''' </summary>
    <SqliteFunction(Name:="FORMAT", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend Class JetFormatFunction
        Inherits SqliteFunction

        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Dim value As Object = args(0)
            If value Is Nothing OrElse value Is DBNull.Value OrElse args(1) Is Nothing OrElse args(1) Is DBNull.Value Then Return value
            Dim d As Date
            If Not Date.TryParseExact(CStr(value), JetSql.DateStoreFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, d) AndAlso
               Not JetSql.TryParseDate(CStr(value), d) Then
                Return value
            End If
            Return d.ToString(JetSql.NetDateFormat(CStr(args(1))), CultureInfo.InvariantCulture)
        End Function

    End Class

End Namespace
