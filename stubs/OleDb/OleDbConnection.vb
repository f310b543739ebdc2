' Stand-in for System.Data.OleDb.OleDbConnection (Mono leaves OleDb unimplemented), on SQLite through
' Mono.Data.Sqlite. A Jet connection (Provider=Microsoft.Jet.OLEDB.4.0;Data Source=X.mdb) opens the
' SQLite file X.mdb, which must exist (ADOX Catalog.Create in stubs/Interop makes new ones). A
' SQLOLEDB connection opens <folder>/<Initial Catalog>.sqlite, the folder named by the environment
' variable AUDIT_SQLSERVER_DIR (default <LocalApplicationData>/SQLServer); the stand-in server holds
' every catalog, so a missing one is created. On Open the files of the linked tables recorded in
' MSysLinks are attached (their tables are then seen under their own names) and the stored queries
' in MSysQueries become TEMP views.
Imports System.Collections.Generic
Imports System.IO
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbConnection
        Implements IDisposable

        Private m_ConnectionString As String = ""
        Friend Sqlite As SqliteConnection
        Friend IsJet As Boolean
        Friend Transaction As OleDbTransaction

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Property ConnectionString As String
            Get
                Return m_ConnectionString
            End Get
            Set(ByVal value As String)
                If Sqlite IsNot Nothing Then Throw New InvalidOperationException("The connection is open.")
                m_ConnectionString = If(value, "")
            End Set
        End Property

        Public ReadOnly Property State As ConnectionState
            Get
                Return If(Sqlite Is Nothing, ConnectionState.Closed, ConnectionState.Open)
            End Get
        End Property

        Public Sub Open()
            If Sqlite IsNot Nothing Then Throw New InvalidOperationException("The connection is already open.")
            Dim conn As SqliteConnection = Nothing
            Try
                Dim parts As Dictionary(Of String, String) = JetFile.ParseConnectionString(m_ConnectionString)
                IsJet = JetFile.IsJet(parts)
                Dim file As String = JetFile.DatabaseFile(parts)
                If IsJet Then
                    If Not IO.File.Exists(file) Then Throw New OleDbException("Could not find file '" & file & "'.", Nothing)
                Else
                    Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(file)))
                End If
                If IO.File.Exists(file) AndAlso Not JetFile.IsSqliteFile(file) Then
                    Throw New OleDbException("Unrecognized database format '" & file & "'.", Nothing)
                End If
                conn = JetFile.OpenSqlite(file)
                AttachLinks(conn)
                CreateStoredQueries(conn)
                Sqlite = conn
            Catch ex As Exception
                If conn IsNot Nothing Then conn.Close()
                Throw OleDbException.From(ex)
            End Try
        End Sub

        ''' <summary>Closes the file; a pending transaction is rolled back, as ADO.NET does.</summary>
        Public Sub Close()
            If Sqlite Is Nothing Then Return
            Try
                If Transaction IsNot Nothing AndAlso Transaction.Inner IsNot Nothing Then Transaction.Inner.Rollback()
            Catch ex As Exception
            End Try
            Transaction = Nothing
            Sqlite.Close()
            Sqlite = Nothing
        End Sub

        Public Function BeginTransaction() As OleDbTransaction
            RequireOpen()
            If Transaction IsNot Nothing Then Throw New InvalidOperationException("OleDbConnection does not support parallel transactions.")
            Try
                Transaction = New OleDbTransaction(Me, Sqlite.BeginTransaction())
            Catch ex As Exception
                Throw OleDbException.From(ex)
            End Try
            Return Transaction
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        Friend Sub EndTransaction(ByVal tx As OleDbTransaction)
            If Transaction Is tx Then Transaction = Nothing
        End Sub

        Friend Sub RequireOpen()
            If Sqlite Is Nothing Then Throw New InvalidOperationException("The connection is not open.")
        End Sub

        ''' <summary>CREATE VIEW: kept in MSysQueries (a view in the file could not reach linked tables) and made a TEMP view.</summary>
        Friend Sub SaveQuery(ByVal name As String, ByVal body As String)
            JetFile.Execute(Sqlite, "CREATE TEMP VIEW [" & name & "] AS " & body)
            JetFile.EnsureQueriesTable(Sqlite)
            JetFile.Execute(Sqlite, "INSERT INTO main." & JetFile.QueriesTable & " (Name, Body) VALUES (@p0, @p1)", name, body)
        End Sub

        Friend Sub DropQuery(ByVal name As String)
            Dim removed As Integer = 0
            If JetFile.HasTable(Sqlite, JetFile.QueriesTable) Then
                removed = JetFile.Execute(Sqlite, "DELETE FROM main." & JetFile.QueriesTable & " WHERE Name = @p0", name)
            End If
            If removed > 0 Then
                JetFile.Execute(Sqlite, "DROP VIEW IF EXISTS temp.[" & name & "]")
            Else
                JetFile.Execute(Sqlite, "DROP VIEW [" & name & "]")
            End If
        End Sub

        Private Sub AttachLinks(ByVal conn As SqliteConnection)
            If Not JetFile.HasTable(conn, JetFile.LinksTable) Then Return
            Dim aliases As New Dictionary(Of String, String)(StringComparer.Ordinal)
            For Each row As Object() In JetFile.Rows(conn, "SELECT Name, RemoteName, Datasource FROM main." & JetFile.LinksTable)
                Dim source As String = JetFile.NativePath(CStr(row(2)))
                If Not aliases.ContainsKey(source) Then
                    ' A link whose file is gone fails when the table is used, as in Jet.
                    If Not IO.File.Exists(source) Then Continue For
                    aliases(source) = "link" & (aliases.Count + 1)
                    JetFile.Execute(conn, "ATTACH DATABASE @p0 AS " & aliases(source), source)
                End If
                If Not String.Equals(CStr(row(0)), CStr(row(1)), StringComparison.OrdinalIgnoreCase) Then
                    JetFile.Execute(conn, "CREATE TEMP VIEW [" & CStr(row(0)) & "] AS SELECT * FROM " & aliases(source) & ".[" & CStr(row(1)) & "]")
                End If
            Next
        End Sub

        Private Sub CreateStoredQueries(ByVal conn As SqliteConnection)
            If Not JetFile.HasTable(conn, JetFile.QueriesTable) Then Return
            Dim pending As List(Of Object()) = JetFile.Rows(conn, "SELECT Name, Body FROM main." & JetFile.QueriesTable)
            ' Queries built on other queries need those first: repeat while any more succeed.
            Dim progress As Boolean = True
            While pending.Count > 0 AndAlso progress
                progress = False
                For Each row As Object() In pending.ToArray()
                    Try
                        JetFile.Execute(conn, "CREATE TEMP VIEW [" & CStr(row(0)) & "] AS " & CStr(row(1)))
                        pending.Remove(row)
                        progress = True
                    Catch ex As SqliteException
                    End Try
                Next
            End While
        End Sub

    End Class

End Namespace
