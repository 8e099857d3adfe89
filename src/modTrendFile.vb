Option Explicit On

Imports System.IO
Imports System.Runtime.CompilerServices

''' <summary>
''' Trend files: a binary file of 32-byte records, record n (1-based) at byte (n - 1) * 32 + 1:
''' the record time as a Date (8 bytes), then one Single (4 bytes) for each of sensors 1 to 6.
''' The file is opened by the caller (FileOpen in OpenMode.Binary) and passed by number.
''' </summary>
Public Module modTrendFile

    Public Const TREND_RECORD_SIZE As Integer = 32

    ''' <summary>A text made fit for a file or folder name: characters a name cannot hold become "_".</summary>
    <Extension()>
    Public Function ValideName(ByVal s As String) As String
        If s Is Nothing Then
            Return ""
        End If
        Dim result As String = s
        For Each c As Char In "\/:*?""<>|"
            result = result.Replace(c, "_"c)
        Next
        For Each c As Char In Path.GetInvalidFileNameChars()
            result = result.Replace(c, "_"c)
        Next
        Return result
    End Function

    ''' <summary>Writes a sensor's value and the record time into record recordNo of the open trend file.</summary>
    Public Sub PutData(ByVal recordNo As Long, ByVal fileNo As Integer, ByVal gasNo As Integer, ByVal value As Single, ByVal recordDate As Date)
        Dim pos As Long = (recordNo - 1) * TREND_RECORD_SIZE + 1
        FilePut(fileNo, recordDate, pos)
        FilePut(fileNo, value, pos + 8 + (gasNo - 1) * 4)
    End Sub

    ''' <summary>Reads a sensor's value from record recordNo of the open trend file.</summary>
    Public Sub GetData(ByVal recordNo As Long, ByVal fileNo As Integer, ByVal gasNo As Integer, ByRef value As Single)
        Dim pos As Long = (recordNo - 1) * TREND_RECORD_SIZE + 1
        FileGet(fileNo, value, pos + 8 + (gasNo - 1) * 4)
    End Sub

End Module
