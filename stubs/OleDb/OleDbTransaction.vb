' Stand-in for System.Data.OleDb.OleDbTransaction: an SQLite transaction on the stand-in connection.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    ''' <summary>
    ''' Commit and Rollback share Finish, which clears Inner once done, so a repeat call throws and
    ''' Dispose rolls back only unfinished work.
    ''' </summary>
    Public NotInheritable Class OleDbTransaction
        Implements IDisposable

        Private ReadOnly m_Connection As OleDbConnection
        Friend Inner As SqliteTransaction

        Friend Sub New(ByVal connection As OleDbConnection, ByVal inner As SqliteTransaction)
            m_Connection = connection
            Me.Inner = inner
        End Sub

        Public ReadOnly Property Connection As OleDbConnection
            Get
                Return m_Connection
            End Get
        End Property

        Public Sub Commit()
            Finish(True)
        End Sub

        Public Sub Rollback()
            Finish(False)
        End Sub

        Private Sub Finish(ByVal keep As Boolean)
            If Inner Is Nothing Then Throw New InvalidOperationException("The transaction has already been committed or rolled back.")
            Try
                If keep Then Inner.Commit() Else Inner.Rollback()
            Catch ex As Exception
                Throw OleDbException.From(ex)
            End Try
            Inner = Nothing
            m_Connection.EndTransaction(Me)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Inner IsNot Nothing Then Rollback()
        End Sub

    End Class

End Namespace
