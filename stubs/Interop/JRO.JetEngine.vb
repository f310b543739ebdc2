' Stand-in for the COM class JRO.JetEngine (Jet Replication Objects): CompactDatabase writes a
' compacted copy of the source SQLite file to a new destination file (VACUUM INTO).
Imports System.Data.OleDb
Imports System.IO
Imports System.Runtime.InteropServices

Namespace JRO

    Public Class JetEngine

        Private Const E_FAIL As Integer = -2147467259

        ''' <summary>Both arguments are Jet connection strings; the destination must not exist yet.</summary>
        Public Sub CompactDatabase(ByVal SourceConnection As String, ByVal Destconnection As String)
            Dim source As String = JetFile.DatabaseFile(JetFile.ParseConnectionString(SourceConnection))
            Dim dest As String = JetFile.DatabaseFile(JetFile.ParseConnectionString(Destconnection))
            If Not File.Exists(source) Then Throw New COMException("Could not find file '" & source & "'.", E_FAIL)
            If Not JetFile.IsSqliteFile(source) Then Throw New COMException("Unrecognized database format '" & source & "'.", E_FAIL)
            If File.Exists(dest) Then Throw New COMException("Database already exists.", E_FAIL)
            Using conn As Mono.Data.Sqlite.SqliteConnection = JetFile.OpenSqlite(source)
                JetFile.Execute(conn, "VACUUM INTO @p0", dest)
            End Using
        End Sub

    End Class

End Namespace
