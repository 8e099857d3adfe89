' Stand-in for JRO.JetEngine (Jet and Replication Objects, COM), which CreateObject("JRO.JetEngine")
' finds in the program: CompactDatabase compacts the SQLite file behind the System.Data.OleDb
' stand-in (the file named by "Data Source=" of the source connection string) into the file named
' by "Data Source=" of the destination, which must not exist yet, as with Jet. The caller then
' puts the compacted file in place of the source.

Imports System.Data.Common
Imports System.Runtime.InteropServices
Imports Mono.Data.Sqlite

Namespace Global.JRO

    <ComVisible(True), ProgId("JRO.JetEngine")>
    Public Class JetEngine

        Public Sub CompactDatabase(ByVal SourceConnection As String, ByVal Destconnection As String)
            Dim source As String = DataSource(SourceConnection)
            Dim destination As String = DataSource(Destconnection)
            If IO.File.Exists(destination) Then Throw New IO.IOException("Database '" & destination & "' already exists.")
            If Not IO.File.Exists(source) Then Throw New IO.FileNotFoundException("Could not find file '" & source & "'.", source)

            ' As with Jet, a database that another connection is writing to is not compacted: the
            ' write lock is taken and given back first, which fails after a few seconds of waiting
            ' while another connection holds it.
            Using con As New SqliteConnection("Data Source=" & source & ";Version=3;FailIfMissing=True;Journal Mode=Delete;Default Timeout=5")
                con.Open()
                Using cmd As New SqliteCommand("BEGIN IMMEDIATE; COMMIT;", con)
                    cmd.ExecuteNonQuery()
                End Using
                Using cmd As New SqliteCommand("VACUUM INTO @destination", con)
                    cmd.Parameters.Add(New SqliteParameter("@destination", destination))
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        Private Shared Function DataSource(ByVal connectionString As String) As String
            Dim builder As New DbConnectionStringBuilder()
            builder.ConnectionString = connectionString
            Dim value As Object = Nothing
            If Not builder.TryGetValue("Data Source", value) Then Throw New ArgumentException("No Data Source in '" & connectionString & "'.")
            Return System.Data.OleDb.JetSql.LocalPath(CStr(value))
        End Function

    End Class

End Namespace
