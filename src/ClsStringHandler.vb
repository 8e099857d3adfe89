Option Explicit On

Imports System.IO

''' <summary>
''' String helpers behind g_ClsStringHandler: message formatting, database values to text, and
''' file names.
''' </summary>
Public Class ClsStringHandler

    ''' <summary>
    ''' Fills the placeholders {0}, {1} and {2} of a message text with the values given.
    ''' </summary>
    Public Function FormatMessage(ByVal format As String, ByVal p1 As Object, Optional ByVal p2 As Object = Nothing, Optional ByVal p3 As Object = Nothing) As String
        Dim result As String = If(format, "")
        result = result.Replace("{0}", CStr(If(p1, "")))
        result = result.Replace("{1}", CStr(If(p2, "")))
        result = result.Replace("{2}", CStr(If(p3, "")))
        Return result
    End Function

    ''' <summary>The path without its extension: "C:\Data\Log.mdb" gives "C:\Data\Log".</summary>
    Public Function GetMainFileName(ByVal path As String) As String
        Dim lastSep As Integer = Math.Max(path.LastIndexOf("\"c), path.LastIndexOf("/"c))
        Dim dot As Integer = path.LastIndexOf("."c)
        If dot > lastSep Then
            Return path.Substring(0, dot)
        End If
        Return path
    End Function

    ''' <summary>A database value as text; NULL gives "".</summary>
    Public Function DBNull2NullStr(ByVal value As Object) As String
        If value Is Nothing OrElse value Is DBNull.Value Then
            Return ""
        End If
        Return CStr(value)
    End Function

    ''' <summary>A database value; NULL gives 0.</summary>
    Public Function DBNull2Zero(ByVal value As Object) As Object
        If value Is Nothing OrElse value Is DBNull.Value Then
            Return 0
        End If
        Return value
    End Function

    ''' <summary>A database value as text; NULL gives "N/A".</summary>
    Public Function DBNull2NA(ByVal value As Object) As String
        If value Is Nothing OrElse value Is DBNull.Value Then
            Return "N/A"
        End If
        Return CStr(value)
    End Function

    ''' <summary>A Yes/No value as "On" or "Off"; NULL gives "".</summary>
    Public Function Bool2OnOff(ByVal value As Object) As String
        If value Is Nothing OrElse value Is DBNull.Value Then
            Return ""
        End If
        Return If(CBool(value), "On", "Off")
    End Function

    ''' <summary>A database date; NULL gives 1900/01/01, the date that stands for "no date".</summary>
    Public Function DBNull2InitialDate(ByVal value As Object) As Date
        If value Is Nothing OrElse value Is DBNull.Value Then
            Return New Date(1900, 1, 1)
        End If
        Return CDate(value)
    End Function

End Class
