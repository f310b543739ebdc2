' Stand-in for the COM classes ADOX.Catalog / ADOX.CatalogClass: creates an SQLite database file and
' lists, links and deletes its tables (see ADOX.Tables) through an ADODB.Connection or a connection string.
Imports System.Data.OleDb
Imports System.IO
Imports System.Runtime.InteropServices

Namespace ADOX

    Public Class Catalog

        Friend Const E_FAIL As Integer = -2147467259
        Private m_Connection As ADODB.Connection

        ''' <summary>An open ADODB.Connection, or a connection string that is opened here.</summary>
        Public Property ActiveConnection As Object
            Get
                Return m_Connection
            End Get
            Set(ByVal value As Object)
                If TypeOf value Is String Then
                    Dim conn As New ADODB.Connection
                    conn.Open(CStr(value))
                    m_Connection = conn
                ElseIf TypeOf value Is ADODB.Connection AndAlso CType(value, ADODB.Connection).State = 1 Then
                    m_Connection = CType(value, ADODB.Connection)
                Else
                    Throw New COMException("Operation is not allowed when the object is closed.", E_FAIL)
                End If
            End Set
        End Property

        ''' <summary>Creates the database file (which must not exist) and returns the connection to it.</summary>
        Public Function Create(ByVal ConnectString As String) As Object
            Dim file As String = JetFile.DatabaseFile(JetFile.ParseConnectionString(ConnectString))
            If IO.File.Exists(file) Then Throw New COMException("Database already exists.", E_FAIL)
            Using conn As Mono.Data.Sqlite.SqliteConnection = JetFile.OpenSqlite(file)
                ' Like Jet's MSysObjects, the system table is there from the start.
                JetFile.EnsureLinksTable(conn)
            End Using
            ActiveConnection = ConnectString
            Return m_Connection
        End Function

        Public ReadOnly Property Tables As Tables
            Get
                Return New Tables(Me)
            End Get
        End Property

        ''' <summary>The SQLite file of the active connection.</summary>
        Friend ReadOnly Property FilePath As String
            Get
                If m_Connection Is Nothing OrElse m_Connection.State <> 1 Then Throw New COMException("Operation is not allowed when the object is closed.", E_FAIL)
                Return m_Connection.FilePath
            End Get
        End Property

    End Class

    Public Class CatalogClass
        Inherits Catalog
    End Class

End Namespace
