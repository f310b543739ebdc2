' Stand-in for System.Data.OleDb.OleDbCommand: runs the command's Jet/SQLOLEDB SQL on the
' connection's SQLite file after JetSql has translated it; every error is an OleDbException.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbCommand
        Implements IDisposable

        Public Property CommandText As String = ""
        Public Property Connection As OleDbConnection
        Public Property Transaction As OleDbTransaction

        Public Sub New()
        End Sub

        Public Sub New(ByVal commandText As String)
            Me.CommandText = commandText
        End Sub

        Public Sub New(ByVal commandText As String, ByVal connection As OleDbConnection)
            Me.CommandText = commandText
            Me.Connection = connection
        End Sub

        Public Sub New(ByVal commandText As String, ByVal connection As OleDbConnection, ByVal transaction As OleDbTransaction)
            Me.CommandText = commandText
            Me.Connection = connection
            Me.Transaction = transaction
        End Sub

        ''' <summary>Rows inserted, updated (matched) or deleted.</summary>
        Public Function ExecuteNonQuery() As Integer
            Dim sql As String = Translated()
            Try
                Dim name As String = Nothing, body As String = Nothing
                If JetSql.IsCreateView(sql, name, body) Then
                    Connection.SaveQuery(name, body)
                    Return 0
                ElseIf JetSql.IsDropView(sql, name) Then
                    Connection.DropQuery(name)
                    Return 0
                End If
                Using cmd As SqliteCommand = MakeCommand(sql)
                    ' Clamped at 0, so statements other than INSERT, UPDATE or DELETE give 0 here,
                    ' where OleDb gives -1.
                    Return Math.Max(cmd.ExecuteNonQuery(), 0)
                End Using
            Catch ex As Exception
                Throw OleDbException.From(ex)
            End Try
        End Function

        ''' <summary>The first column of the first row; Nothing when there is no row, DBNull for NULL.</summary>
        Public Function ExecuteScalar() As Object
            Using r As OleDbDataReader = ExecuteReader()
                Try
                    If Not r.Read() Then Return Nothing
                    Return r.GetValue(0)
                Catch ex As Exception
                    Throw OleDbException.From(ex)
                End Try
            End Using
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return ExecuteReader(CommandBehavior.Default)
        End Function

        Public Function ExecuteReader(ByVal behavior As CommandBehavior) As OleDbDataReader
            Dim sql As String = Translated()
            Dim cmd As SqliteCommand = Nothing
            Try
                cmd = MakeCommand(sql)
                Return New OleDbDataReader(cmd.ExecuteReader(behavior), cmd)
            Catch ex As Exception
                If cmd IsNot Nothing Then cmd.Dispose()
                Throw OleDbException.From(ex)
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        Private Function Translated() As String
            If Connection Is Nothing Then Throw New InvalidOperationException("ExecuteReader: Connection property has not been initialized.")
            Connection.RequireOpen()
            Return JetSql.Translate(CommandText, Connection.IsJet)
        End Function

        Private Function MakeCommand(ByVal sql As String) As SqliteCommand
            Dim cmd As SqliteCommand = Connection.Sqlite.CreateCommand()
            cmd.CommandText = sql
            ' The command's own Transaction property is ignored and the connection's pending
            ' transaction is used, so a command without one still runs in it; OleDb throws
            ' InvalidOperationException when the command's Transaction does not match the
            ' connection's pending one.
            If Connection.Transaction IsNot Nothing Then cmd.Transaction = Connection.Transaction.Inner
            Return cmd
        End Function

    End Class

End Namespace
