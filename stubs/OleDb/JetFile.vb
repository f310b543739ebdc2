' Stand-in helper for the Jet / SQL Server OLE DB providers: where a connection string's database
' lives as an SQLite file, and the two system tables that hold what Jet keeps in MSysObjects:
'   MSysLinks   (Name, RemoteName, Datasource)  linked tables (written by ADOX Tables.Append)
'   MSysQueries (Name, Body)                    stored queries (CREATE VIEW), made TEMP views on Open
' Shared source: compiled into the console (with the OleDb stand-in) and into stubs/Interop.
Imports System.Collections.Generic
Imports System.IO
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend Module JetFile

        Public Const LinksTable As String = "MSysLinks"
        Public Const QueriesTable As String = "MSysQueries"
        ' Folder of the SQL Server catalogs (one SQLite file per Initial Catalog).
        Public Const SqlServerDirVariable As String = "AUDIT_SQLSERVER_DIR"

        ''' <summary>Key/value pairs of an OLE DB connection string; keys case-insensitive, quoted values unquoted.</summary>
        Public Function ParseConnectionString(ByVal text As String) As Dictionary(Of String, String)
            Dim parts As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Dim i As Integer = 0
            If text Is Nothing Then Return parts
            While i < text.Length
                Dim eq As Integer = text.IndexOf("="c, i)
                If eq < 0 Then Exit While
                Dim key As String = text.Substring(i, eq - i).Trim().TrimStart(";"c).Trim()
                i = eq + 1
                While i < text.Length AndAlso text(i) = " "c
                    i += 1
                End While
                Dim value As New Text.StringBuilder
                If i < text.Length AndAlso (text(i) = "'"c OrElse text(i) = """"c) Then
                    Dim q As Char = text(i)
                    i += 1
                    While i < text.Length
                        If text(i) = q Then
                            If i + 1 < text.Length AndAlso text(i + 1) = q Then
                                value.Append(q)
                                i += 2
                                Continue While
                            End If
                            i += 1
                            Exit While
                        End If
                        value.Append(text(i))
                        i += 1
                    End While
                    Dim semi As Integer = text.IndexOf(";"c, i)
                    i = If(semi < 0, text.Length, semi + 1)
                Else
                    Dim semi As Integer = text.IndexOf(";"c, i)
                    If semi < 0 Then semi = text.Length
                    value.Append(text.Substring(i, semi - i).Trim())
                    i = semi + 1
                End If
                If key.Length > 0 Then parts(key) = value.ToString()
            End While
            Return parts
        End Function

        Public Function IsJet(ByVal parts As Dictionary(Of String, String)) As Boolean
            Return parts.ContainsKey("Provider") AndAlso parts("Provider").IndexOf("Jet", StringComparison.OrdinalIgnoreCase) >= 0
        End Function

        ''' <summary>The SQLite file behind a connection string: Jet's Data Source, or the SQL Server catalog's file.</summary>
        Public Function DatabaseFile(ByVal parts As Dictionary(Of String, String)) As String
            If IsJet(parts) Then
                If Not parts.ContainsKey("Data Source") OrElse parts("Data Source").Length = 0 Then
                    Throw New ArgumentException("No Data Source in the connection string")
                End If
                Return NativePath(parts("Data Source"))
            End If
            If Not parts.ContainsKey("Initial Catalog") OrElse parts("Initial Catalog").Length = 0 Then
                Throw New ArgumentException("No Initial Catalog in the connection string")
            End If
            Dim folder As String = Environment.GetEnvironmentVariable(SqlServerDirVariable)
            If String.IsNullOrEmpty(folder) Then
                folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "SQLServer")
            End If
            Return Path.Combine(NativePath(folder), parts("Initial Catalog") & ".sqlite")
        End Function

        ''' <summary>
        ''' A Windows-style path as the native SQLite library needs it: backslashes become the
        ''' platform separator and each existing folder or file is matched without regard to case
        ''' (what MONO_IOMAP=all does for managed file calls).
        ''' </summary>
        Public Function NativePath(ByVal windowsPath As String) As String
            If Path.DirectorySeparatorChar = "\"c Then Return windowsPath
            Dim p As String = windowsPath.Replace("\"c, "/"c)
            Dim pieces As String() = p.Split("/"c)
            Dim result As String = If(p.StartsWith("/"), "/", "")
            For Each piece As String In pieces
                If piece.Length = 0 Then Continue For
                Dim candidate As String = If(result.Length = 0, piece, Path.Combine(result, piece))
                If Not File.Exists(candidate) AndAlso Not Directory.Exists(candidate) Then
                    Dim folder As String = If(result.Length = 0, ".", result)
                    If Directory.Exists(folder) Then
                        For Each entry As String In Directory.GetFileSystemEntries(folder)
                            If String.Equals(Path.GetFileName(entry), piece, StringComparison.OrdinalIgnoreCase) Then
                                candidate = If(result.Length = 0, Path.GetFileName(entry), entry)
                                Exit For
                            End If
                        Next
                    End If
                End If
                result = candidate
            Next
            Return result
        End Function

        ''' <summary>True when the file is empty or starts with the SQLite header.</summary>
        Public Function IsSqliteFile(ByVal file As String) As Boolean
            Dim header(15) As Byte
            Using s As New FileStream(file, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                If s.Length = 0 Then Return True
                If s.Read(header, 0, 16) < 16 Then Return False
            End Using
            Return Text.Encoding.ASCII.GetString(header, 0, 15) = "SQLite format 3"
        End Function

        ''' <summary>An open SQLite connection on an existing file, waiting for other writers.</summary>
        Public Function OpenSqlite(ByVal file As String) As SqliteConnection
            Dim conn As New SqliteConnection("Data Source=""" & file & """;Version=3")
            conn.Open()
            Execute(conn, "PRAGMA busy_timeout = 10000")
            Return conn
        End Function

        Public Function Execute(ByVal conn As SqliteConnection, ByVal sql As String, ByVal ParamArray values As Object()) As Integer
            Using cmd As SqliteCommand = conn.CreateCommand()
                cmd.CommandText = sql
                For n As Integer = 0 To values.Length - 1
                    cmd.Parameters.Add(New SqliteParameter("@p" & n, values(n)))
                Next
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>Rows of a query as arrays of raw values.</summary>
        Public Function Rows(ByVal conn As SqliteConnection, ByVal sql As String, ByVal ParamArray values As Object()) As List(Of Object())
            Dim result As New List(Of Object())
            Using cmd As SqliteCommand = conn.CreateCommand()
                cmd.CommandText = sql
                For n As Integer = 0 To values.Length - 1
                    cmd.Parameters.Add(New SqliteParameter("@p" & n, values(n)))
                Next
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    While r.Read()
                        Dim row(r.FieldCount - 1) As Object
                        r.GetValues(row)
                        result.Add(row)
                    End While
                End Using
            End Using
            Return result
        End Function

        Public Function HasTable(ByVal conn As SqliteConnection, ByVal name As String) As Boolean
            Return Rows(conn, "SELECT name FROM main.sqlite_master WHERE type = 'table' AND name = @p0 COLLATE NOCASE", name).Count > 0
        End Function

        Public Sub EnsureLinksTable(ByVal conn As SqliteConnection)
            Execute(conn, "CREATE TABLE IF NOT EXISTS main." & LinksTable & " (Name VARCHAR(255) COLLATE NOCASE PRIMARY KEY, RemoteName VARCHAR(255), Datasource VARCHAR(255))")
        End Sub

        Public Sub EnsureQueriesTable(ByVal conn As SqliteConnection)
            Execute(conn, "CREATE TABLE IF NOT EXISTS main." & QueriesTable & " (Name VARCHAR(255) COLLATE NOCASE PRIMARY KEY, Body LONGTEXT)")
        End Sub

    End Module

End Namespace
