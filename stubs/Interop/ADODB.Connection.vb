' Stand-in for the COM class ADODB.Connection: Open checks that the Jet (or SQLOLEDB) connection
' string names an SQLite database file and keeps its path for ADOX.Catalog.ActiveConnection.
Imports System.Data.OleDb
Imports System.IO
Imports System.Runtime.InteropServices

Namespace ADODB

    Public Class Connection

        Private Const E_FAIL As Integer = -2147467259
        Public Property ConnectionString As String = ""
        Friend FilePath As String

        ''' <summary>1 (adStateOpen) after Open, 0 (adStateClosed) otherwise.</summary>
        Public ReadOnly Property State As Integer
            Get
                Return If(FilePath Is Nothing, 0, 1)
            End Get
        End Property

        Public Sub Open(Optional ByVal ConnectionString As String = "", Optional ByVal UserID As String = "", Optional ByVal Password As String = "", Optional ByVal Options As Integer = -1)
            If ConnectionString.Length > 0 Then Me.ConnectionString = ConnectionString
            Dim file As String = JetFile.DatabaseFile(JetFile.ParseConnectionString(Me.ConnectionString))
            If Not IO.File.Exists(file) Then Throw New COMException("Could not find file '" & file & "'.", E_FAIL)
            If Not JetFile.IsSqliteFile(file) Then Throw New COMException("Unrecognized database format '" & file & "'.", E_FAIL)
            FilePath = file
        End Sub

        Public Sub Close()
            If FilePath Is Nothing Then Throw New COMException("Operation is not allowed when the object is closed.", E_FAIL)
            FilePath = Nothing
        End Sub

    End Class

End Namespace
