Option Strict Off
Option Explicit On

Imports DockingE2.General

Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds to files the trend file of every LOG_HEAD row that the DELETE statement sql is about to
    ''' remove. It must run before that statement. The path is built as the device classes write it:
    ''' &lt;database main name&gt;_Trend\&lt;serial&gt;\&lt;folder&gt;\&lt;names&gt;&lt;model suffix&gt;. Event headers
    ''' (FOLDERID "-----") have no trend file. The caller deletes the files after its commit.
    ''' </summary>
    Private Sub getTrendFolder(ByVal con As OleDbCon, ByVal sql As String, ByRef files() As String)
        Dim pos As Integer = InStr(1, sql, " FROM ", CompareMethod.Text)
        If pos = 0 Then Exit Sub

        Dim reader As System.Data.OleDb.OleDbDataReader = con.SelectSql("SELECT SERIALNO, FOLDERID, [NAMES], MODEL" & Mid(sql, pos))
        Try
            While reader.Read()
                Dim folderId As String = Trim(g_ClsStringHandler.DBNull2NullStr(reader.GetValue(1)))
                If folderId <> "" AndAlso folderId <> "-----" Then
                    Dim path As String = g_ClsStringHandler.GetMainFileName(g_Setting.DataLocation) & "_Trend\" & _
                        modTrendFile.ValideName(Trim(g_ClsStringHandler.DBNull2NullStr(reader.GetValue(0)))) & "\" & _
                        g_ClsOther.SwitchRL(folderId) & "\" & _
                        modTrendFile.ValideName(g_ClsStringHandler.DBNull2NullStr(reader.GetValue(2))) & _
                        getSuffix(Trim(g_ClsStringHandler.DBNull2NullStr(reader.GetValue(3))))
                    If files Is Nothing Then
                        ReDim files(0)
                    Else
                        ReDim Preserve files(files.Length)
                    End If
                    files(files.GetUpperBound(0)) = path
                End If
            End While
        Finally
            reader.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The trend-file suffix of a model, as its device class sets m_TrendSuffix: ".Dat" for the
    ''' GW3 and Welretro (04) families, none for GX-Force (GXForce sets no suffix), ".Das" for the
    ''' direct-linked instruments (GX-6100, 9000 series, EAGLE3).
    ''' </summary>
    Friend Shared Function getSuffix(ByVal model As String) As String
        If model = "GX-Force" Then
            Return ""
        ElseIf is04(model) OrElse isGW3(model) Then
            Return ".Dat"
        Else
            Return ".Das"
        End If
    End Function

End Class
