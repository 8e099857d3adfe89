Option Explicit On

Imports System.IO
Imports System.Text

Namespace General

    ''' <summary>
    ''' Reads and writes "key=value" lines under "[section]" headers of an INI file, as the
    ''' Windows profile functions do: section and key names are case-insensitive, a missing file,
    ''' section or key reads as the default, and a write adds the file, section or key it needs.
    ''' </summary>
    Public Class IniFile

        ' The system's code page; as UTF-8 (Mono) without a byte-order mark, as profile files have none.
        Private Shared ReadOnly FileEncoding As Encoding = If(Encoding.Default.CodePage = 65001, New UTF8Encoding(False), Encoding.Default)

        Public Function ReadValueFromIniFile(ByVal section As String, ByVal key As String, ByVal defaultValue As String, ByVal fileName As String) As String
            If Not File.Exists(fileName) Then
                Return defaultValue
            End If
            Dim lines() As String = File.ReadAllLines(fileName, FileEncoding)
            Dim keyIndex As Integer = FindKey(lines, section, key)
            If keyIndex < 0 Then
                Return defaultValue
            End If
            Dim value As String = lines(keyIndex).Substring(lines(keyIndex).IndexOf("="c) + 1).Trim(" "c)
            ' A value in double quotes is returned without them.
            If value.Length >= 2 AndAlso value.StartsWith("""") AndAlso value.EndsWith("""") Then
                value = value.Substring(1, value.Length - 2)
            End If
            Return value
        End Function

        Public Sub WriteValueToIniFile(ByVal section As String, ByVal key As String, ByVal value As Object, ByVal fileName As String)
            Dim lines As New List(Of String)
            If File.Exists(fileName) Then
                lines.AddRange(File.ReadAllLines(fileName, FileEncoding))
            End If
            Dim newLine As String = key & "=" & CStr(value)
            Dim keyIndex As Integer = FindKey(lines.ToArray(), section, key)
            If keyIndex >= 0 Then
                lines(keyIndex) = newLine
            Else
                Dim sectionIndex As Integer = FindSection(lines.ToArray(), section)
                If sectionIndex < 0 Then
                    lines.Add("[" & section & "]")
                    lines.Add(newLine)
                Else
                    ' The key goes after the last non-blank line of its section.
                    Dim insertAt As Integer = sectionIndex + 1
                    Dim i As Integer = sectionIndex + 1
                    While i < lines.Count AndAlso Not IsSectionLine(lines(i))
                        If lines(i).Trim() <> "" Then insertAt = i + 1
                        i += 1
                    End While
                    lines.Insert(insertAt, newLine)
                End If
            End If
            File.WriteAllLines(fileName, lines.ToArray(), FileEncoding)
        End Sub

        Private Shared Function IsSectionLine(ByVal line As String) As Boolean
            Dim t As String = line.Trim()
            Return t.StartsWith("[") AndAlso t.Contains("]")
        End Function

        Private Shared Function FindSection(ByVal lines() As String, ByVal section As String) As Integer
            For i As Integer = 0 To lines.Length - 1
                If IsSectionLine(lines(i)) Then
                    Dim t As String = lines(i).Trim()
                    Dim name As String = t.Substring(1, t.IndexOf("]"c) - 1).Trim()
                    If String.Compare(name, section, True) = 0 Then
                        Return i
                    End If
                End If
            Next
            Return -1
        End Function

        Private Shared Function FindKey(ByVal lines() As String, ByVal section As String, ByVal key As String) As Integer
            Dim sectionIndex As Integer = FindSection(lines, section)
            If sectionIndex < 0 Then
                Return -1
            End If
            For i As Integer = sectionIndex + 1 To lines.Length - 1
                If IsSectionLine(lines(i)) Then
                    Exit For
                End If
                Dim eq As Integer = lines(i).IndexOf("="c)
                If eq > 0 AndAlso Not lines(i).TrimStart().StartsWith(";") Then
                    If String.Compare(lines(i).Substring(0, eq).Trim(), key, True) = 0 Then
                        Return i
                    End If
                End If
            Next
            Return -1
        End Function

    End Class

End Namespace
