' Stand-in for the COM collection ADOX.Tables: the tables of the catalog's SQLite file (system tables
' MSys*, tables, views, stored queries of MSysQueries and links of MSysLinks); Append records a Jet
' link (Jet OLEDB:Create Link) in MSysLinks, which the OleDb stand-in attaches on Open; Delete drops.
Imports System.Data.OleDb
Imports System.IO
Imports System.Runtime.InteropServices
Imports Mono.Data.Sqlite

Namespace ADOX

    Public Class Tables
        Implements IEnumerable

        Private ReadOnly m_Catalog As Catalog

        Friend Sub New(ByVal catalog As Catalog)
            m_Catalog = catalog
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Object) As Table
            Get
                Dim all As List(Of Table) = List()
                If TypeOf Index Is Integer AndAlso CInt(Index) >= 0 AndAlso CInt(Index) < all.Count Then Return all(CInt(Index))
                Dim found As Table = all.Find(Function(t) String.Equals(t.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                If found Is Nothing Then Throw New COMException("Item cannot be found in the collection corresponding to the requested name or ordinal.", Catalog.E_FAIL)
                Return found
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return List().Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List().GetEnumerator()
        End Function

        ''' <summary>Only linked tables can be appended: Name, Jet OLEDB:Remote Table Name, Jet OLEDB:Link Datasource, Jet OLEDB:Create Link = True.</summary>
        Public Sub Append(ByVal Item As Object)
            Dim table As Table = CType(Item, Table)
            Dim remote As Object = table.Properties.ValueOf("Jet OLEDB:Remote Table Name")
            Dim source As Object = table.Properties.ValueOf("Jet OLEDB:Link Datasource")
            ' ADOX also appends new ordinary tables with their columns, while this stub refuses
            ' any table that is not a complete Jet link.
            If Not True.Equals(table.Properties.ValueOf("Jet OLEDB:Create Link")) OrElse remote Is Nothing OrElse source Is Nothing Then
                Throw New NotSupportedException("Only linked tables can be appended here.")
            End If
            If List().Exists(Function(t) String.Equals(t.Name, table.Name, StringComparison.OrdinalIgnoreCase)) Then
                Throw New COMException("Table '" & table.Name & "' already exists.", Catalog.E_FAIL)
            End If
            ' Jet reads the remote table's definition when the link is made.
            Dim sourceFile As String = JetFile.NativePath(CStr(source))
            If Not File.Exists(sourceFile) Then Throw New COMException("Could not find file '" & sourceFile & "'.", Catalog.E_FAIL)
            Using conn As SqliteConnection = JetFile.OpenSqlite(sourceFile)
                If Not JetFile.HasTable(conn, CStr(remote)) Then
                    Throw New COMException("The Microsoft Jet database engine cannot find the input table or query '" & CStr(remote) & "'.", Catalog.E_FAIL)
                End If
            End Using
            Using conn As SqliteConnection = JetFile.OpenSqlite(m_Catalog.FilePath)
                JetFile.EnsureLinksTable(conn)
                JetFile.Execute(conn, "INSERT INTO main." & JetFile.LinksTable & " (Name, RemoteName, Datasource) VALUES (@p0, @p1, @p2)", table.Name, CStr(remote), CStr(source))
            End Using
            table.SetType("LINK")
        End Sub

        Public Sub Delete(ByVal Item As Object)
            ' An ordinal is read as a name here, because the index is turned into a string first,
            ' whereas ADOX also deletes by ordinal position.
            Dim table As Table = Me.Item(CStr(Item))
            Using conn As SqliteConnection = JetFile.OpenSqlite(m_Catalog.FilePath)
                Select Case table.Type
                    Case "LINK"
                        JetFile.Execute(conn, "DELETE FROM main." & JetFile.LinksTable & " WHERE Name = @p0", table.Name)
                    Case "VIEW"
                        If JetFile.HasTable(conn, JetFile.QueriesTable) AndAlso
                           JetFile.Execute(conn, "DELETE FROM main." & JetFile.QueriesTable & " WHERE Name = @p0", table.Name) > 0 Then Return
                        JetFile.Execute(conn, "DROP VIEW main.[" & table.Name & "]")
                    Case Else
                        JetFile.Execute(conn, "DROP TABLE main.[" & table.Name & "]")
                End Select
            End Using
        End Sub

        ''' <summary>
        ''' Empty here, unlike ADOX, where Refresh reloads the collection; each Item, Count and
        ''' enumeration in this stub rereads the file anyway.
        ''' </summary>
        Public Sub Refresh()
        End Sub

        Private Function List() As List(Of Table)
            Dim result As New List(Of Table)
            Using conn As SqliteConnection = JetFile.OpenSqlite(m_Catalog.FilePath)
                For Each row As Object() In JetFile.Rows(conn, "SELECT name, type FROM main.sqlite_master WHERE type IN ('table', 'view') AND name NOT LIKE 'sqlite%' ORDER BY name")
                    Dim name As String = CStr(row(0))
                    Dim type As String = If(CStr(row(1)) = "view", "VIEW", If(name.StartsWith("MSys", StringComparison.OrdinalIgnoreCase), "SYSTEM TABLE", "TABLE"))
                    result.Add(NewTable(name, type))
                Next
                If JetFile.HasTable(conn, JetFile.QueriesTable) Then
                    For Each row As Object() In JetFile.Rows(conn, "SELECT Name FROM main." & JetFile.QueriesTable)
                        result.Add(NewTable(CStr(row(0)), "VIEW"))
                    Next
                End If
                If JetFile.HasTable(conn, JetFile.LinksTable) Then
                    For Each row As Object() In JetFile.Rows(conn, "SELECT Name FROM main." & JetFile.LinksTable)
                        result.Add(NewTable(CStr(row(0)), "LINK"))
                    Next
                End If
            End Using
            Return result
        End Function

        Private Function NewTable(ByVal name As String, ByVal type As String) As Table
            Dim t As New Table With {.Name = name, .ParentCatalog = m_Catalog}
            t.SetType(type)
            Return t
        End Function

    End Class

End Namespace
