Imports System.Data.OleDb
Imports System.Threading
''' <summary>
''' Wraps one OleDb connection that is shared by direct calls on the caller's thread and by queued
''' jobs run on a private worker thread. Every piece of database work, direct or queued, first takes
''' m_RunLock, so only one command uses the connection at a time. Queued jobs go through m_DBJobsIn
''' to the worker and then into m_DBJobsOut, and the window named in the job is posted a message so
''' it can collect the result with GetCompleteJob. ConnectionString must be set before any work,
''' because OpenIfRequired uses m_conn.
''' </summary>
Public Class DBAccess

    '************************************************************************************
    ' To Access database
    '************************************************************************************

    Const cMyClass As String = "DBAccess."

    ''' <summary>
    ''' Codes written into the DataType column of the layouts built by RunTableSchema; each one maps
    ''' a .NET column type name to a number that callers can test.
    ''' </summary>
    Public Enum Data_Types
        typeString = 1
        typeDateTime = 2
        typeInt32 = 3
        typeInt16 = 4
        typeDecimal = 5
    End Enum

    'Definitions
    Public Enum Job_Type
        ''' <summary>
        ''' Picks which Run routine the worker thread calls for a queued JobInfo.
        ''' </summary>
        ExecuteScalar
        ExecuteNonQuery
        FillDataTable
        TableSchema
    End Enum

    ''' <summary>
    ''' Held for the whole of every database call, by the direct methods and by the worker thread,
    ''' because they all share m_conn and m_Transaction.
    ''' </summary>
    Dim m_RunLock As Object = New Object
    ''' <summary>
    ''' Timeouts in milliseconds passed to Monitor.TryEnter: up to 10 seconds for the run lock and 5
    ''' seconds for a queue lock. When a timeout runs out, the caller gets an exception or a trace
    ''' line instead of blocking forever.
    ''' </summary>
    Const cMaxRunLock As Integer = 10000
    Const cMaxQueueLock As Integer = 5000

    ''' <summary>
    ''' Read by the worker at the top of each pass, so it only takes effect once the worker wakes;
    ''' this is why Shutdown also signals m_AutoEvent.
    ''' </summary>
    Dim m_ThreadShutdown As Boolean = False 'Set T and worker thread will stop when done.
    Dim m_WorkerThread As Thread
    ''' <summary>
    ''' Auto-reset, so one Set wakes the worker once; a Set made while the worker is busy stays
    ''' pending and makes its next wait return at once.
    ''' </summary>
    Dim m_AutoEvent As AutoResetEvent

    'Database
    Dim m_conString As String
    ''' <summary>
    ''' Both are filled by the ConnectionString setter: IsJet when the string names Microsoft.Jet,
    ''' and JetPath from its Data Source part.
    ''' </summary>
    Dim m_IsJet As Boolean = False
    Dim m_JetPath As String = ""
    Dim m_conn As OleDb.OleDbConnection
    Dim m_Transaction As OleDb.OleDbTransaction
    ''' <summary>
    ''' Cache of table layouts keyed by table name. RunTableSchema fills it, and it is replaced with
    ''' an empty set whenever the connection string changes, so layouts from another database are
    ''' not reused.
    ''' </summary>
    Dim m_schema As DataSet = New DataSet
    ''' <summary>
    ''' Jobs waiting for the worker; every access is guarded by Monitor on the queue object itself.
    ''' </summary>
    Dim m_DBJobsIn As Queue = New Queue
    ''' <summary>
    ''' Finished jobs, with results or error text, waiting for GetCompleteJob; guarded the same way.
    ''' </summary>
    Dim m_DBJobsOut As Queue = New Queue
    ''' <summary>
    ''' Set only when a SQL Server connection string carries a password part; it holds the value
    ''' returned by Utils.EnDeCrypt for that part.
    ''' </summary>
    Dim m_password As String = Nothing

    ''' <summary>
    ''' Starts the worker at once, before any connection string is set. A job queued before
    ''' ConnectionString is set fails inside OpenIfRequired and comes back with m_Error filled.
    ''' </summary>
    Sub New()
        'Constructor
        'Create the events.
        Trace.WriteLine(cMyClass & "New New()")
        Me.m_AutoEvent = New AutoResetEvent(False)

        ' Start up a thread to run the SQL cmds
        Me.m_WorkerThread = New Thread(New ThreadStart(AddressOf DBWorkerThread))
        m_WorkerThread.Name = "DB worker thread"
        ' Below normal priority lets queued database work yield to the program's other threads.
        m_WorkerThread.Priority = ThreadPriority.BelowNormal
        ' IsBackground is left at its default of False, so this loop keeps the process running
        ' until Shutdown lets it exit.
        m_WorkerThread.Start()
    End Sub


    ''' <summary>
    ''' Returns without waiting for the worker. A job that is already running finishes, and the
    ''' worker leaves at its next check of m_ThreadShutdown.
    ''' </summary>
    Sub Shutdown()
        Trace.WriteLine(cMyClass & "Shutdown Stopping worker thread")
        If Not m_WorkerThread Is Nothing Then
            Try
                'Signal the thread to shutdown
                m_ThreadShutdown = True

                ' Signal the event to wake up the thread
                Trace.WriteLine(cMyClass & "Shutdown Signal worker thread")
                ' Wakes the worker from its wait of up to 30 seconds, so it sees the flag now
                ' instead of at the timeout.
                Me.m_AutoEvent.Set()

            Catch ex As Exception
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Only filled from a SQL Server connection string; it keeps its previous value when a new
    ''' string has no password part.
    ''' </summary>
    Public ReadOnly Property Password() As String
        Get
            Return Me.m_password
        End Get
    End Property

    ''' <summary>
    ''' Setting splits the string into what is logged and what is used to connect, detects Jet,
    ''' commits and closes the current connection, and then builds a new unopened connection. The
    ''' open itself is left to OpenIfRequired.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return Me.m_conString
        End Get
        Set(ByVal value As String)

            Dim DataSourcePos As Integer
            Dim tmp As String

            'Set connection string
            Me.m_conString = value

            'Check for jet
            Me.m_IsJet = False
            ' Reset first, so a non-Jet string or a failed parse never leaves the previous
            ' database's Jet details in place.
            Me.m_JetPath = ""
            If Not Me.m_conString Is Nothing Then
                If (Me.m_conString.IndexOf("Microsoft.Jet") >= 0) Then
                    Try
                        ' IndexOf is case-sensitive, so only "Data Source" written in exactly that
                        ' case is found.
                        DataSourcePos = Me.m_conString.IndexOf("Data Source")
                        If DataSourcePos >= 0 Then
                            tmp = Me.m_conString.Substring(DataSourcePos + 12)
                            Dim pos2 As Integer = tmp.IndexOf(";")
                            If pos2 >= 0 Then
                                tmp = tmp.Substring(0, pos2)
                            End If
                            ' Doubled single quotes inside a quoted path are turned back into one
                            ' quote.
                            Me.m_JetPath = tmp.Trim.Trim(New Char() {"'"c}).Replace("''", "'")
                        End If
                        ' IsJet is set whenever the provider text is present, even if no Data
                        ' Source part was found; in that case JetPath stays empty.
                        Me.m_IsJet = True
                    Catch ex As Exception
                        Trace.WriteLine(cMyClass & "ConnectionString Err " & ex.Message)
                    End Try
                End If
            End If

            If Not Me.m_conString Is Nothing Then
                ' Needs the provider written exactly as Provider='SQLOLEDB', quotes included.
                If Me.m_conString.IndexOf("Provider='SQLOLEDB'") >= 0 Then
                    ' SQL server DB. Dont want to log password in trace
                    Try
                        ' The parts are rebuilt one by one. An empty part, such as the one after a
                        ' trailing ";", is dropped from both strings.
                        Dim bits As String() = Me.m_conString.Trim.Split(New Char() {";"c})
                        Dim cLoggingString As String = ""
                        Dim cWorkingString As String = ""
                        For n As Integer = 0 To bits.Length - 1
                            Dim bStoreValue As Boolean = True
                            ' The match on "password=" is case-sensitive and made after trimming.
                            ' The nine characters of that prefix are removed, and the rest goes
                            ' through Utils.EnDeCrypt.
                            If bits(n).Trim.StartsWith("password=") Then
                                Me.m_password = Utils.EnDeCrypt(bits(n).Substring(9))
                                ' The part is rebuilt with the EnDeCrypt result and goes only into
                                ' the string used for connecting, not into m_conString.
                                bits(n) = "password=" & Me.m_password
                                bStoreValue = False
                            End If
                            If bits(n).Length > 0 Then
                                cLoggingString &= bits(n) & ";"
                                If bStoreValue Then cWorkingString &= bits(n) & ";"
                            End If
                        Next
                        value = cLoggingString
                        Me.m_conString = cWorkingString
                    Catch ex As Exception
                        Trace.WriteLine(cMyClass & "ConnectionString Err " & ex.Message)
                    End Try
                End If
            End If

            Trace.WriteLine(cMyClass & "ConnectionString = '" & Me.m_conString & "'")

            'Commit any open Transactions
            If Not Me.m_conn Is Nothing Then
                ' An open transaction on the old connection is committed, not rolled back, before
                ' the connection is closed. A failing commit is ignored, so the switch still
                ' happens.
                If Me.m_conn.State = ConnectionState.Open Then
                    If Not Me.m_Transaction Is Nothing Then
                        Try
                            Me.m_Transaction.Commit()
                            Me.m_Transaction = Nothing
                        Catch ex As Exception
                        End Try
                    End If
                    Me.m_conn.Close()
                End If
            End If

            ' For strings that are not SQL Server, value is unchanged. The new connection stays
            ' closed until the first call to OpenIfRequired.
            Me.m_conn = New OleDbConnection(value)

            ' Drops the cached layouts, which belong to the previous connection.
            Me.m_schema = New DataSet

        End Set
    End Property

    Public ReadOnly Property IsJet() As Boolean
        Get
            Return Me.m_IsJet
        End Get
    End Property

    Public ReadOnly Property JetPath() As String
        Get
            Return Me.m_JetPath
        End Get
    End Property

    ''' <summary>
    ''' Only tells whether a non-empty connection string has been set; it does not look at the
    ''' connection's state.
    ''' </summary>
    Public Function IsDBOpen() As Boolean
        If Me.m_conString Is Nothing OrElse Me.m_conString.Length = 0 Then
            IsDBOpen = False
        Else
            IsDBOpen = True
        End If
        Trace.WriteLine(cMyClass & "IsDBOpen " & IsDBOpen.ToString)
    End Function


    ''' <summary>
    ''' Commits any open transaction before closing. Errors are traced and swallowed, so Close never
    ''' throws. m_conn is kept, and the next command reopens it through OpenIfRequired.
    ''' </summary>
    Public Sub Close()
    ' ***************************************************************************
    ' Purpose:      To Close a Database
    ' Accepts:      
    ' Returns:      
    ' ***************************************************************************
        Try
            If Not Me.m_conn Is Nothing Then
                SyncLock Me.m_RunLock
                    'Commit any open Transactions
                    If Not Me.m_Transaction Is Nothing Then
                        Try
                            Me.m_Transaction.Commit()
                            Me.m_Transaction = Nothing
                        Catch ex As Exception
                        End Try
                    End If
                    Me.m_conn.Close()
                End SyncLock
            End If
        Catch ex As Exception
            Trace.WriteLine(cMyClass & "Close Err " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Called at the start of every Run routine and by BeginTransaction. If ConnectionString was
    ''' never set, m_conn is Nothing, so the State check throws, and the exception is traced and
    ''' rethrown.
    ''' </summary>
    Private Sub OpenIfRequired()
    ' ***************************************************************************
    ' Purpose:      To open dB if required
    ' Accepts:      
    ' Returns:      
    ' ***************************************************************************

        Try
            If Me.m_conn.State <> ConnectionState.Open Then
                Trace.WriteLine("")
                Trace.WriteLine(" ********************************************************")
                ' For SQL Server this traces m_conString, which the ConnectionString setter built
                ' without the password part.
                Trace.WriteLine(cMyClass & "OpenIfRequired Open DB -> " & Me.m_conString)
                Trace.WriteLine(" ********************************************************")
                Trace.WriteLine("")
                Me.m_conn.Open()
            End If
        Catch ex As Exception
            Trace.WriteLine(cMyClass & "OpenIfRequired Err " & ex.Message)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Errors are returned as text starting with "Err " and are never thrown, so callers must test
    ''' for an empty string. This method takes m_RunLock while it opens and starts the transaction.
    ''' </summary>
    Public Function BeginTransaction() As String
    ' ***************************************************************************
    ' Purpose:      To start a tranaction
    ' Accepts:      
    ' Returns:      "" or error message
    ' ***************************************************************************
        Trace.WriteLine(cMyClass & "BeginTransaction")
        BeginTransaction = ""
        Try
            If Me.m_conn Is Nothing Then
                BeginTransaction = "Err connection not set"
                Trace.WriteLine(cMyClass & "BeginTransaction " & BeginTransaction)
                Exit Function
            End If
            SyncLock Me.m_RunLock
                OpenIfRequired()
                ' Every command built later passes m_Transaction, so all work, direct or queued, joins
                ' this transaction until Commit or RollBack clears it.
                Me.m_Transaction = Me.m_conn.BeginTransaction
            End SyncLock
        Catch ex As Exception
            BeginTransaction = "Err " & ex.Message
            Trace.WriteLine(cMyClass & "BeginTransaction " & BeginTransaction)
        End Try
    End Function

    ''' <summary>
    ''' Returns "" on success, "No tranaction set !" when no transaction is open, or "Err " plus the
    ''' message. m_Transaction stays set if Rollback throws.
    ''' </summary>
    Public Function RollBack() As String
    ' ***************************************************************************
    ' Purpose:      To rollback a tranaction
    ' Accepts:      
    ' Returns:      "" or error message
    ' ***************************************************************************
        Trace.WriteLine(cMyClass & "RollBack")
        RollBack = ""
        Try
            If Not Me.m_Transaction Is Nothing Then
                SyncLock Me.m_RunLock
                    Me.m_Transaction.Rollback()
                    Me.m_Transaction = Nothing
                End SyncLock
            Else
                RollBack = "No tranaction set !"
                Trace.WriteLine(cMyClass & "RollBack " & RollBack)
            End If
        Catch ex As Exception
            RollBack = "Err " & ex.Message
            Trace.WriteLine(cMyClass & "RollBack " & RollBack)
        End Try
    End Function

    ''' <summary>
    ''' Returns the same values as RollBack, and m_Transaction likewise stays set if Commit throws.
    ''' </summary>
    Public Function Commit() As String
    ' ***************************************************************************
    ' Purpose:      To commit a tranaction
    ' Accepts:      
    ' Returns:      "" or error message
    ' ***************************************************************************
        Trace.WriteLine(cMyClass & "Commit")
        Commit = ""
        Dim fCommit As Boolean = False
        Try
            If Not Me.m_Transaction Is Nothing Then
                SyncLock Me.m_RunLock
                    Me.m_Transaction.Commit()
                    Me.m_Transaction = Nothing
                End SyncLock
            Else
                Commit = "No tranaction set !"
                Trace.WriteLine(cMyClass & "Commit " & Commit)
            End If
        Catch ex As Exception
            Commit = "Err " & ex.Message
            Trace.WriteLine(cMyClass & "Commit " & Commit)
        End Try
    End Function

    ''' <summary>
    ''' Meant to be called once per posted completion message. It returns Nothing when the out queue
    ''' is empty or its lock is not obtained within 5 seconds, so callers must test for Nothing.
    ''' Jobs come back in the order the worker finished them.
    ''' </summary>
    Public Function GetCompleteJob() As JobInfo
        '****************************************************************
        ' Purpose :- To get the completed job
        '****************************************************************
        GetCompleteJob = Nothing
        Try
            If Monitor.TryEnter(Me.m_DBJobsOut, cMaxQueueLock) Then
                If Me.m_DBJobsOut.Count > 0 Then
                    Trace.WriteLine(cMyClass & "GetCompleteJob jobs complete = " & Me.m_DBJobsOut.Count)
                    ' Dequeue returns Object, which is converted to JobInfo when assigned.
                    GetCompleteJob = Me.m_DBJobsOut.Dequeue
                    Monitor.Exit(Me.m_DBJobsOut)
                Else
                    Monitor.Exit(Me.m_DBJobsOut)
                    Trace.WriteLine(cMyClass & "GetCompleteJob No jobs complete!")
                End If
            Else
                Trace.WriteLine(cMyClass & "GetCompleteJob Failed to get lock on queue!")
            End If

        Catch ex As Exception
            Trace.WriteLine(cMyClass & "GetCompleteJob Exception '" & ex.Message & "'")
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Runs at once on the calling thread, waiting up to 10 seconds for m_RunLock so it cannot
    ''' overlap a queued job on the shared connection. The lock is released in Finally whether the
    ''' command succeeds or throws.
    ''' </summary>
    Public Function ExecuteScalar(ByRef sqlcmd As String) As String

        Dim _haveLock As Boolean = False
        Try
            ExecuteScalar = Nothing

            If Monitor.TryEnter(Me.m_RunLock, cMaxRunLock) Then
                _haveLock = True
                ExecuteScalar = RunExecuteScalar(sqlcmd)
            Else
                Throw New ApplicationException("Failed to get lock to run job")
            End If

        Catch ex As Exception
            Trace.WriteLine(cMyClass & "ExecuteScalar Err " & sqlcmd)
            Trace.WriteLine(cMyClass & "ExecuteScalar " & ex.Message)
            Throw
        Finally
            ' The flag ensures Monitor.Exit runs only when TryEnter succeeded.
            If _haveLock Then
                Monitor.Exit(Me.m_RunLock)
            End If
        End Try

    End Function

    ''' <summary>
    ''' Queues the command instead of running it; the result comes back later in the JobInfo's
    ''' m_Status or m_Error. The callback is stored in the job, not called here, and Ref and the
    ''' four Args travel with the job unchanged for the receiver.
    ''' </summary>
    Public Sub ExecuteScalar(ByRef hWnd As IntPtr, ByRef sqlcmd As String, ByRef cb As DBCallComplete, _
                       Optional ByRef Ref As Object = Nothing, _
                       Optional ByRef Arg1 As Object = Nothing, _
                       Optional ByRef Arg2 As Object = Nothing, _
                       Optional ByRef Arg3 As Object = Nothing, _
                       Optional ByRef Arg4 As Object = Nothing)

        Try

            If cb Is Nothing Then
                Throw New ApplicationException("DBAccess.ExecuteScalar Callback is set to nothing !!")
            End If

            Dim newJob As New JobInfo(hWnd, Job_Type.ExecuteScalar, sqlcmd, Nothing, Nothing, cb, Ref, Arg1, Arg2, Arg3, Arg4)
            If Monitor.TryEnter(Me.m_DBJobsIn, cMaxQueueLock) Then
                Me.m_DBJobsIn.Enqueue(newJob)
                Monitor.Exit(Me.m_DBJobsIn)
                ' Set after the queue lock is released, so the woken worker can take the lock
                ' straight away.
                Me.m_AutoEvent.Set()
            Else
                Throw New ApplicationException("DBAccess.ExecuteScalar Failed to get lock to add job")
            End If

        Catch ex As Exception
            Trace.WriteLine(cMyClass & "ExecuteScalar Exception '" & ex.Message & "'")
            Throw
        End Try

    End Sub


    ''' <summary>
    ''' Tries the command up to four times, sleeping 500 ms after each OleDbException; any other
    ''' exception is rethrown at once. If all four attempts fail with an OleDbException, the last
    ''' one is rethrown.
    ''' </summary>
    Private Function RunExecuteScalar(ByVal sqlcmd As String) As String

        RunExecuteScalar = Nothing

        Trace.WriteLine(cMyClass & "RunExecuteScalar Cmd = " & sqlcmd, "V")

        Try

            OpenIfRequired()

            Dim nPassLoop As Integer
            For nPassLoop = 0 To 3
                Try

                    Dim command As OleDbCommand = New OleDbCommand(sqlcmd, Me.m_conn, Me.m_Transaction)

                    ' CStr turns the first column of the first row into text; for example, a count
                    ' of 7 comes back as "7".
                    Dim scalarResult As Object = command.ExecuteScalar
                    If Not IsDBNull(scalarResult) Then RunExecuteScalar = CStr(scalarResult)
                    Exit Function

                Catch ex As OleDbException
                    Trace.WriteLine(cMyClass & "RunExecuteScalar [" & CStr(nPassLoop) & "] Err " & ex.Message)
                    If nPassLoop = 3 Then Throw
                    System.Threading.Thread.Sleep(500)

                Catch ex As Exception
                    'Do not retry any other type of exception
                    Throw
                End Try

            Next

        Catch ex As Exception
            Trace.WriteLine(cMyClass & "RunExecuteScalar Err " & sqlcmd)
            Trace.WriteLine(cMyClass & "RunExecuteScalar Exception '" & ex.Message & "'")
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Uses the same locking as ExecuteScalar and returns the affected row count as text.
    ''' </summary>
    Public Function ExecuteNonQuery(ByRef sqlcmd As String) As String
        Dim _haveLock As Boolean = False
        Try
            ExecuteNonQuery = ""
            If Monitor.TryEnter(Me.m_RunLock, cMaxRunLock) Then
                _haveLock = True
                ExecuteNonQuery = RunExecuteNonQuery(sqlcmd)
            Else
                Throw New ApplicationException("Failed to get lock to run job")
            End If

        Catch ex As Exception
            Trace.WriteLine(cMyClass & "ExecuteNonQuery Err " & sqlcmd)
            Trace.WriteLine(cMyClass & "ExecuteNonQuery " & ex.Message)
            Throw
        Finally
            If _haveLock Then
                Monitor.Exit(Me.m_RunLock)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Queues the same way as the ExecuteScalar overload. Although cb is optional here, leaving it
    ''' out throws.
    ''' </summary>
    Public Sub ExecuteNonQuery(ByRef hWnd As IntPtr, ByRef sqlcmd As String, _
    Optional ByRef cb As DBCallComplete = Nothing, _
    Optional ByRef Ref As Object = Nothing, _
    Optional ByRef Arg1 As Object = Nothing, _
    Optional ByRef Arg2 As Object = Nothing, _
    Optional ByRef Arg3 As Object = Nothing, _
    Optional ByRef Arg4 As Object = Nothing)

        Try

            If cb Is Nothing Then
                Throw New ApplicationException("Callback is set to nothing !!")
            End If

            Dim newJob As New JobInfo(hWnd, Job_Type.ExecuteNonQuery, sqlcmd, Nothing, Nothing, cb, Ref, Arg1, Arg2, Arg3, Arg4)
            If Monitor.TryEnter(Me.m_DBJobsIn, cMaxQueueLock) Then
                Me.m_DBJobsIn.Enqueue(newJob)
                Monitor.Exit(Me.m_DBJobsIn)
                Me.m_AutoEvent.Set()
            Else
                Throw New ApplicationException("Failed to get lock to add job")
            End If

        Catch ex As Exception
            Trace.WriteLine(cMyClass & "ExecuteNonQuery Exception '" & ex.Message & "'")
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Retries as RunExecuteScalar does, but after four OleDbExceptions it returns "" instead of a
    ''' count: DeleteAID deletes by AID from every table ctlAssetTableMap names, Win32_WindowsSecurity
    ''' too, which is no table, and that failure is passed over here.
    ''' </summary>
    Private Function RunExecuteNonQuery(ByRef sqlcmd As String) As String

        RunExecuteNonQuery = ""

        Trace.WriteLine(cMyClass & "RunExecuteNonQuery Cmd = " & sqlcmd, "V")

        Try
            OpenIfRequired()

            Dim nPassLoop As Integer
            For nPassLoop = 0 To 3
                Try

                    Dim command As OleDbCommand = New OleDbCommand(sqlcmd, Me.m_conn, Me.m_Transaction)

                    ' Example: an UPDATE that touches three rows returns "3".
                    RunExecuteNonQuery = CStr(command.ExecuteNonQuery())
                    Exit Function

                Catch ex As OleDbException
                    Trace.WriteLine(cMyClass & "RunExecuteNonQuery [" & CStr(nPassLoop) & "] Err " & ex.Message)
                    System.Threading.Thread.Sleep(500)

                Catch ex As Exception
                    'Do not retry any other type of exception
                    Throw

                End Try
            Next
            Exit Function

        Catch ex As Exception
            Trace.WriteLine(cMyClass & "RunExecuteNonQuery Err " & sqlcmd)
            Trace.WriteLine(cMyClass & "RunExecuteNonQuery Exception '" & ex.Message & "'")
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Direct, locked version; rows are added to the table the caller passes in.
    ''' </summary>
    Public Sub FillDataTable(ByRef SqlCmd As String, ByRef dt As DataTable)
        Dim _haveLock As Boolean = False
        Try
            If Monitor.TryEnter(Me.m_RunLock, cMaxRunLock) Then
                _haveLock = True
                RunFillDataTable(SqlCmd, dt)
            Else
                Throw New ApplicationException("Failed to get lock to run job")
            End If

        Catch ex As Exception
            Trace.WriteLine(cMyClass & "FillDataTable Err " & SqlCmd)
            Trace.WriteLine(cMyClass & "FillDataTable " & ex.Message)
            Throw
        Finally
            If _haveLock Then
                Monitor.Exit(Me.m_RunLock)
            End If
        End Try
    End Sub


    ''' <summary>
    ''' dt is stored in the job and filled later by the worker, so the caller should not read it
    ''' until the completion message arrives.
    ''' </summary>
    Public Sub FillDataTable(ByRef hWnd As IntPtr, ByRef SqlCmd As String, ByRef dt As DataTable, ByRef cb As DBCallComplete, _
                       Optional ByRef ref As Object = Nothing, _
                       Optional ByRef Arg1 As Object = Nothing, _
                       Optional ByRef Arg2 As Object = Nothing, _
                       Optional ByRef Arg3 As Object = Nothing, _
                       Optional ByRef Arg4 As Object = Nothing)

        Try

            If cb Is Nothing Then
                Throw New ApplicationException("Callback is set to nothing !!")
            End If

            Dim newJob As New JobInfo(hWnd, Job_Type.FillDataTable, SqlCmd, Nothing, dt, cb, ref, Arg1, Arg2, Arg3, Arg4)
            If Monitor.TryEnter(Me.m_DBJobsIn, cMaxQueueLock) Then
                Me.m_DBJobsIn.Enqueue(newJob)
                Monitor.Exit(Me.m_DBJobsIn)
                Trace.WriteLine(cMyClass & "FillDataTable Signal worker thread")
                Me.m_AutoEvent.Set()
            Else
                Throw New ApplicationException("Failed to get lock to add job")
            End If

        Catch ex As Exception
            Trace.WriteLine(cMyClass & "FillDataTable Exception '" & ex.Message & "'")
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Makes four attempts with 500 ms pauses, like the other Run routines. If all of them fail
    ''' with an OleDbException, the last one is rethrown.
    ''' </summary>
    Private Sub RunFillDataTable(ByRef sqlcmd As String, ByRef dt As DataTable)
        Trace.WriteLine(cMyClass & "RunFillDataTable Cmd = " & sqlcmd, "V")

        Try
            OpenIfRequired()

            Dim nPassLoop As Integer
            For nPassLoop = 0 To 3
                Try

                    Dim da As OleDbDataAdapter
                    ' A new adapter is built for each attempt. Because OpenIfRequired has already
                    ' opened m_conn, Fill leaves the connection open afterwards.
                    da = New OleDbDataAdapter(sqlcmd, Me.m_conn)
                    ' ADO.NET requires a command on a connection with a pending local transaction
                    ' to carry that transaction, so the select command is given m_Transaction,
                    ' which may be Nothing.
                    da.SelectCommand.Transaction = Me.m_Transaction
                    ' Rows are added to whatever dt already holds.
                    da.Fill(dt)
                    Exit Sub
                Catch ex As OleDbException
                    Trace.WriteLine(cMyClass & "RunFillDataTable [" & CStr(nPassLoop) & "] Err " & ex.Message)
                    If nPassLoop = 3 Then Throw
                    System.Threading.Thread.Sleep(500)
                Catch ex As Exception
                    ' Do not retry any other type of exception
                    Throw
                End Try
            Next

        Catch ex As OleDbException
            Trace.WriteLine(cMyClass & "RunFillDataTable Err " & sqlcmd)
            Trace.WriteLine(cMyClass & "RunFillDataTable Exception '" & ex.Message & "'")
            ' For this one ErrorCode only, it adds a trace line asking for the database to be
            ' closed and reopened; the exception is rethrown either way.
            If ex.ErrorCode = -2147467259 Then Trace.WriteLine(cMyClass & "RunFillDataTable Must close / reopen database !!")
            Throw

        Catch ex As Exception
            Trace.WriteLine(cMyClass & "RunFillDataTable Err " & sqlcmd)
            Trace.WriteLine(cMyClass & "RunFillDataTable Exception '" & ex.Message & "'")
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Direct version. Because DataTable is ByRef, the caller's variable is replaced with the
    ''' layout table, which is the instance held in the m_schema cache.
    ''' </summary>
    Public Sub TableSchema(ByRef TableName As String, ByRef DataTable As DataTable)
        Dim _haveLock As Boolean = False
        Try

            If Monitor.TryEnter(Me.m_RunLock, cMaxRunLock) Then
                _haveLock = True
                RunTableSchema(TableName, DataTable)
            Else
                Throw New ApplicationException("Failed to get lock to run job")
            End If

        Catch ex As Exception
            Trace.WriteLine(cMyClass & "TableSchema " & ex.Message)
            Throw
        Finally
            If _haveLock Then
                Monitor.Exit(Me.m_RunLock)
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Queues a layout request. The worker replaces m_DataTableToFill in the JobInfo with the
    ''' layout table, so the receiver must read it from the job, not from the variable it passed in.
    ''' </summary>
    Public Sub TableSchema(ByRef hWnd As IntPtr, ByRef TableName As String, ByRef DataTable As DataTable, _
    Optional ByRef cb As DBCallComplete = Nothing, _
    Optional ByRef ref As Object = Nothing, _
    Optional ByRef Arg1 As Object = Nothing, _
    Optional ByRef Arg2 As Object = Nothing, _
    Optional ByRef Arg3 As Object = Nothing, _
    Optional ByRef Arg4 As Object = Nothing)

        Try
            If cb Is Nothing Then
                Throw New ApplicationException("Callback is set to nothing !!")
            End If
            Dim newJob As New JobInfo(hWnd, Job_Type.TableSchema, Nothing, TableName, DataTable, cb, ref, Arg1, Arg2, Arg3, Arg4)
            If Monitor.TryEnter(Me.m_DBJobsIn, cMaxQueueLock) Then
                Me.m_DBJobsIn.Enqueue(newJob)
                Monitor.Exit(Me.m_DBJobsIn)
                Trace.WriteLine(cMyClass & "TableSchema Signal worker thread")
                Me.m_AutoEvent.Set()
            Else
                Throw New ApplicationException("Failed to get lock to add job")
            End If

        Catch ex As Exception
            Trace.WriteLine(cMyClass & "TableSchema Exception '" & ex.Message & "'")
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Looks the table up in m_schema first and only queries the database on a miss. On a miss it
    ''' builds a three-column layout of ColumnName, DataType code and ColumnSize, with one row per
    ''' column, and caches that table only when it has at least one column.
    ''' </summary>
    Private Sub RunTableSchema(ByRef TableName As String, ByRef dt As DataTable)
        Dim SchemaReader As OleDbDataReader = Nothing
        ' Tables.Item returns Nothing when no table of that name is cached, which is the miss
        ' case.
        dt = Me.m_schema.Tables.Item(TableName)
        If dt Is Nothing Then
            Try

                Dim schemaSqlCommand As OleDbCommand
                Dim col_type As Data_Types
                Dim schemadt As DataTable = New DataTable
                ' The table is added to the cache only once its layout has been built.
                dt = New DataTable(TableName)
                Dim schemasqlcmd As String = "SELECT * FROM " & TableName
                OpenIfRequired()

                Dim nPassLoop As Integer
                For nPassLoop = 0 To 3
                    Try
                        schemaSqlCommand = New OleDbCommand(schemasqlcmd, Me.m_conn, Me.m_Transaction)
                        ' SchemaOnly asks the provider for column information without returning
                        ' data rows.
                        SchemaReader = schemaSqlCommand.ExecuteReader(CommandBehavior.SchemaOnly)
                        schemadt = SchemaReader.GetSchemaTable()
                        Exit For
                    Catch ex As OleDbException
                        Trace.WriteLine(cMyClass & "RunTableSchema [" & CStr(nPassLoop) & "] Err " & ex.Message)
                        System.Threading.Thread.Sleep(500)

                    Catch ex As Exception
                        'Do not retry any other type of exception
                        Throw
                    End Try
                Next

                dt.Columns.Add("ColumnName", Type.GetType("System.String"))
                ' Although declared Decimal, this column holds a Data_Types code; for example, an
                ' Int32 column gets 3.
                dt.Columns.Add("DataType", Type.GetType("System.Decimal"))
                dt.Columns.Add("ColumnSize", Type.GetType("System.Decimal"))
                Dim i As Integer = 0
                For Each row As DataRow In schemadt.Rows

                    Dim NewRow As DataRow = dt.NewRow
                    NewRow.Item(0) = row.Item("ColumnName").ToString

                    ' Set the date type
                    Dim DataType As String = row.Item("DataType").ToString
                    Select Case DataType
                        Case "System.String" : col_type = Data_Types.typeString
                        Case "System.DateTime" : col_type = Data_Types.typeDateTime
                        Case "System.Int32" : col_type = Data_Types.typeInt32
                        Case "System.Int16" : col_type = Data_Types.typeInt16
                        Case "System.Decimal" : col_type = Data_Types.typeDecimal
                        Case Else
                            col_type = Nothing
                            Trace.WriteLine(cMyClass & "RunTableSchema Unknown type '" & DataType & "'")
                    End Select
                    NewRow.Item(1) = col_type
                    ' ColumnSize is read back through its text form; for example, a text column of
                    ' size 50 stores 50.
                    NewRow.Item(2) = Integer.Parse(row.Item("ColumnSize").ToString)
                    dt.Rows.Add(NewRow)
                    i += 1
                Next
                If schemadt.Rows.Count > 0 Then Me.m_schema.Tables.Add(dt)
                ' Leaving through Exit Sub inside the Try still runs Finally, which closes the
                ' reader.
                Exit Sub

            Catch ex As OleDbException
                Trace.WriteLine(cMyClass & "RunTableSchema Err " & ex.ErrorCode)
                Trace.WriteLine(cMyClass & "RunTableSchema Exception '" & ex.Message & "'")
                Throw

            Catch ex As Exception
                ' Throw any other type of exception
                Trace.WriteLine(cMyClass & "RunTableSchema Exception '" & ex.Message & "'")
                Throw
            Finally
                If Not SchemaReader Is Nothing Then
                    ' The reader is closed here because the shared connection cannot run another
                    ' command while a data reader on it is still open.
                    SchemaReader.Close()
                    SchemaReader = Nothing
                End If
            End Try

        End If

    End Sub

' *****************************************************************************************
    Private Sub DBWorkerThread()
        ' Runs for the object's whole life. Each pass takes the run lock, takes one job from the
        ' in queue, runs it, puts it on the out queue and posts message 1024 to the job's window.
        ' It then waits for a signal or 30 seconds, unless more jobs are waiting.
        Trace.WriteLine(cMyClass & "DBWorkerThread Starting")

        ' Tracks whether this pass holds m_RunLock, so Finally releases the lock only when it was
        ' taken.
        Dim _haveLock As Boolean = False

        ' Wait for signal loop
        While (True)

            Try

                ' If asked to shutdown then leave. 
                If m_ThreadShutdown Then Exit While

                ' Try and get a lock to run a job.
                If Not Monitor.TryEnter(Me.m_RunLock, cMaxRunLock) Then
                    ' The GoTo leaves the Try, so Finally still runs, and the pass ends without
                    ' touching the queue.
                    Trace.WriteLine(cMyClass & "DBWorkerThread Failed to get runLock to run")
                    GoTo WaitForSignal
                Else
                    _haveLock = True
                End If

                ' Get the job
                Dim newJob As JobInfo
                ' The run lock is taken before the queue lock, so a job is only taken off the
                ' queue when it can be run at once.
                If Monitor.TryEnter(Me.m_DBJobsIn, cMaxQueueLock) Then
                    If Me.m_DBJobsIn.Count > 0 Then
                        Trace.WriteLine(cMyClass & "DBWorkerThread jobs to do " & Me.m_DBJobsIn.Count)
                        newJob = Me.m_DBJobsIn.Dequeue
                        Monitor.Exit(Me.m_DBJobsIn)
                    Else
                        Monitor.Exit(Me.m_DBJobsIn)
                        ' With nothing queued, the GoTo exits the Try, Finally gives up the run
                        ' lock, and the thread goes to wait.
                        GoTo WaitForSignal
                    End If
                Else
                    Trace.WriteLine(cMyClass & "DBWorkerThread Failed to get lock on in queue Or signaled!")
                    GoTo WaitForSignal
                End If


                Try
                    'Perform the action
                    Select Case newJob.m_JobType
                        Case Job_Type.ExecuteNonQuery
                            newJob.m_Status = RunExecuteNonQuery(newJob.m_SqlCmd)
                        Case Job_Type.ExecuteScalar
                            newJob.m_Status = RunExecuteScalar(newJob.m_SqlCmd)
                        Case Job_Type.FillDataTable
                            RunFillDataTable(newJob.m_SqlCmd, newJob.m_DataTableToFill)
                        Case Job_Type.TableSchema
                            RunTableSchema(newJob.m_TableName, newJob.m_DataTableToFill)
                        Case Else
                            Throw New ApplicationException("DBAccess.DBWorkerThread Unknown job type " & newJob.m_JobType.ToString)
                    End Select
                Catch ex As Exception
                    'Err
                    newJob.m_Error = ex.Message
                End Try

                ' Send a post to say done
                Trace.WriteLine(cMyClass & "DBWorkerThread job complete")

                If Monitor.TryEnter(Me.m_DBJobsOut, cMaxQueueLock) Then
                    Me.m_DBJobsOut.Enqueue(newJob)
                    Monitor.Exit(Me.m_DBJobsOut)
                    Trace.WriteLine(cMyClass & "DBWorkerThread post job complete message")
                    ' The message carries no job data; the window is expected to call
                    ' GetCompleteJob to collect the job.
                    API.PostMessage(newJob.m_hWnd, WM_DBJOBCOMPLETE, 0, 0)
                Else
                    Trace.WriteLine(cMyClass & "DBWorkerThread Failed to get lock on out queue!")
                    GoTo WaitForSignal
                End If


            Catch ex As Exception
                ' Any error outside the job itself is logged, and the loop goes on.
                Utils.LogError(cMyClass & "DBWorkerThread", ex, False)

            Finally
                If _haveLock Then
                    ' Released before waiting, so direct calls can run between queued jobs.
                    Monitor.Exit(Me.m_RunLock)
                    _haveLock = False
                End If
            End Try


' The 30-second timeout lets the loop recheck m_ThreadShutdown and the queue even when no signal
' comes. When jobs are still queued, it skips the wait and starts the next pass at once.
WaitForSignal:
            ' Wait to be signaled for more work or timeout !
            If Me.m_DBJobsIn.Count = 0 Then
                Trace.WriteLine(cMyClass & "DBWorkerThread waiting for signal", "V")
                Me.m_AutoEvent.WaitOne(30000, False)
            Else
                Trace.WriteLine(cMyClass & "DBWorkerThread More jobs to do. " & Me.m_DBJobsIn.Count)
            End If

        End While
        'will exit the thread at this point
        Trace.WriteLine(cMyClass & "DBWorkerThread Shutdown")
    End Sub  ' DBWorkerThread

    ''' <summary>
    ''' Carries one queued request through both queues. The constructor sets the request half, and
    ''' the worker fills m_Status, m_Error and m_DataTableToFill.
    ''' </summary>
    Public Class JobInfo
        Public m_hWnd As IntPtr
        Public m_JobType As Job_Type
        ''' <summary>
        ''' Nothing for TableSchema jobs.
        ''' </summary>
        Public m_SqlCmd As String
        ''' <summary>
        ''' Nothing except for TableSchema jobs.
        ''' </summary>
        Public m_TableName As String
        Public m_DataTableToFill As DataTable
        ''' <summary>
        ''' Stored for the receiver of the finished job; DBAccess itself never calls it.
        ''' </summary>
        Public m_CallBackSub As DBCallComplete
        Public m_JobReference As Object
        ''' <summary>
        ''' Text result of Scalar or NonQuery jobs; it stays "" for fill and layout jobs and when
        ''' the job failed.
        ''' </summary>
        Public m_Status As String = ""
        ''' <summary>
        ''' The exception message when the job failed; "" means the job succeeded.
        ''' </summary>
        Public m_Error As String = ""
        Public m_Arg1 As Object
        Public m_Arg2 As Object
        Public m_Arg3 As Object
        Public m_Arg4 As Object
        Public Sub New(ByRef hWnd As IntPtr, ByRef JobType As Job_Type, ByRef SqlCmd As String, ByRef TableName As String, ByRef DataTableToFill As DataTable, _
                       ByVal CallBackSub As DBCallComplete, ByRef JobReference As Object, _
                       Optional ByRef Arg1 As Object = Nothing, _
                       Optional ByRef Arg2 As Object = Nothing, _
                       Optional ByRef Arg3 As Object = Nothing, _
                       Optional ByRef Arg4 As Object = Nothing)
            Me.m_hWnd = hWnd
            Me.m_JobType = JobType
            Me.m_SqlCmd = SqlCmd
            Me.m_TableName = TableName
            Me.m_DataTableToFill = DataTableToFill
            Me.m_CallBackSub = CallBackSub
            Me.m_JobReference = JobReference
            Me.m_Arg1 = Arg1
            Me.m_Arg2 = Arg2
            Me.m_Arg3 = Arg3
            Me.m_Arg4 = Arg4
        End Sub
    End Class

End Class
