Imports CommonRoutines
Imports System.IO
Imports System.Windows.Forms
Imports ADOX
Imports ADODB
Imports JRO
Imports SysReflect = System.Reflection

Module JetUtils
Private Const cMyClass As String = "JetUtils."
Public g_AppDataRoot As String = _
  System.IO.Path.GetDirectoryName(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData)

'*****************************************************************************************************
'* Purpose: Default entry.
'* Inputs:  na (the command line is read from Environment.CommandLine)
'* Retunrs: na
'* Notes:   - Runs the command given on the command line and sets the exit code
'*****************************************************************************************************
Public Sub Main()

  ' Exit codes used below: 100 means no arguments or an unexpected error, 101 means a wrong
  ' parameter count, and 900 means the COM classes could not be created. Otherwise the code comes
  ' from CInt of the action's Boolean result. An unknown command, or none, keeps this initial 100.
  Dim lExitCode As Integer = 100              'assume failure

  '--- load our settings
  UserSettings.LoadUserSettings()

  '--- now setup our log file 
  Dim lTraceListener As New LogMsgTraceListener

  ' If the log file cannot be opened, the listener is never added. Trace output then reaches only
  ' the listeners that were already configured.
  If (lTraceListener.OpenLogFile(UserSettings.g_TraceFile) = True) Then
    ' A configured level of Off is not applied, so the listener keeps its default of Error.
    ' Uncategorised Trace.WriteLine calls, as used throughout this module, are filtered only by
    ' Off. Any level other than Off therefore writes them all.
    If (UserSettings.TraceLevel > TraceLevel.Off) Then _
      lTraceListener.TraceLevel = UserSettings.TraceLevel

    ' Debug and Trace share one listener collection, so adding the listener here also captures
    ' every Trace.WriteLine in this module.
    Debug.Listeners.Add(lTraceListener)
  End If

  '--- we are now ready
  Trace.WriteLine(cMyClass & "Main Starting, trace level " & CStr(UserSettings.TraceLevel) & _
                           " Version " & Application.ProductVersion)
  ' The command line has the form "<exe> Command,Param1,Param2": everything after the program path
  ' is split on commas. The first item picks the action, and each action needs exactly two
  ' parameters. Because commas are the separator, a path cannot itself contain a comma.
  Trace.WriteLine(cMyClass & "Main Args " & Environment.CommandLine)

  Try

    Dim lParams() As String     'parameters
    Dim lCmdLine As String = Environment.CommandLine().Trim

    ' A quoted program path such as "C:\Tools\JetUtils.exe" CreateJetDBFile,C:\a.mdb,True is cut
    ' off up to and including its closing quote. That leaves " CreateJetDBFile,C:\a.mdb,True",
    ' which splits into three items.
    If (lCmdLine.StartsWith("""")) Then
      Dim lOffset As Integer = lCmdLine.IndexOf(""""c, 1)
      lCmdLine = lCmdLine.Remove(0, lOffset + 1)
    ElseIf (lCmdLine.StartsWith(Environment.GetCommandLineArgs()(0))) Then
      ' An unquoted program path, as Mono gives it, is cut off the same way.
      lCmdLine = lCmdLine.Remove(0, Environment.GetCommandLineArgs()(0).Length)
    End If

    lParams = lCmdLine.Split(","c)

    If lParams.Length = 0 Then
      Trace.WriteLine(cMyClass & "Main No arguments !!")
      lExitCode = 100
      GoTo Main_Exit
    End If

    ' Only the command name is trimmed, so the leading space left after the program path does no
    ' harm. The parameters are passed on exactly as typed, spaces included.
    Select Case lParams(0).Trim
      Case "CreateJetDBFile"

        ' We expect command and 2 parameters
        If lParams.Length <> 3 Then
          Trace.WriteLine(cMyClass & "Main CreateJetDBFile arg count wrong")
          lExitCode = 101
          GoTo Main_Exit
        End If

        '** now do it

        Dim lResult As Boolean = CreateJetDBFile(lParams(1), CBool(lParams(2)))
        ' In VB, CInt(True) is -1 and CInt(False) is 0. A newly created file therefore exits with
        ' -1, and an existing file left alone exits with 0. A third parameter that is not Boolean
        ' text makes CBool throw, which lands in the Catch with exit code 100.
        lExitCode = CInt(lResult)

      Case "ReMakeJetDBLinks"

        'we expect command and 2 parameters
        If lParams.Length <> 3 Then
          Trace.WriteLine(cMyClass & "Main ReMakeJetDBLinks arg count wrong")
          lExitCode = 101
          GoTo Main_Exit
        End If

        '** now do it

        Dim lResult As Boolean = ReMakeJetDBLinks(lParams(1), lParams(2))
        lExitCode = CInt(lResult)

      Case "CompactJetDataBase"
        If lParams.Length <> 3 Then
          Trace.WriteLine(cMyClass & "Main CompactDataBase arg count wrong")
          lExitCode = 101
          GoTo Main_Exit
        End If

        ' CompactJetDataBase reports failure through its result rather than throwing. A failed
        ' compaction therefore exits with 0, not 100.
        Dim lResult As Boolean = CompactJetDataBase(lParams(1), lParams(2))
        lExitCode = CInt(lResult)

      Case Else
        Trace.WriteLine(cMyClass & "Main Unknown cmd '" & lParams(0))
    End Select

  Catch lExcept As Exception
    Trace.WriteLine(cMyClass & "Main Err " & lExcept.Message)

    ' The exception message is matched by its leading text. COM reports this message when the
    ' ADOX, ADO or JRO classes or the Jet provider are not registered on the machine.
    If (lExcept.Message.StartsWith("Class not registered")) Then
      Trace.WriteLine(cMyClass & "Main No Jet 4 installed ?")
      lExitCode = 900
    Else
      lExitCode = 100
    End If
  End Try

Main_Exit:
  ' Main is a Sub, so the process exit code comes from Environment.ExitCode. Every path, including
  ' the GoTo exits and the Catch, arrives here with lExitCode set.
  Environment.ExitCode = lExitCode
  Trace.WriteLine(cMyClass & "Main ExitCode " & CStr(lExitCode))

End Sub

'*---------------------------------------------------------------------
'** CreateJetDBFile
'** Purpose: Creates a Jet file using ADOX
'** Inputs:   string  : full FilePath.
'**           boolean : true : overwrite file if it exists else leave alone
'** Returns:  boolean
'** Note:     Throws Exception on error.
'*---------------------------------------------------------------------
Public Function CreateJetDBFile(ByVal FilePath As String, _
                                ByVal OverWriteDBFile As Boolean) As Boolean

  Const cMyMethod As String = cMyClass & "CreateJetDBFile"
  Dim lADOXCatlg As Catalog = Nothing
  Dim lADOXConnectString As String
  Dim lReturn As Boolean = False

  Trace.WriteLine(cMyMethod & " '" & FilePath & "' OverWrite " & CStr(OverWriteDBFile))

  Try
    ' An existing file with no overwrite requested returns False without throwing. An existing
    ' file with overwrite requested is deleted first, so the ADOX Create that follows starts with
    ' no file at that path.
    If IO.File.Exists(FilePath) Then
      If (OverWriteDBFile = True) Then
        IO.File.Delete(FilePath)
      Else
        Trace.WriteLine(cMyMethod & " Does exist, Over Write not requested -> ignore")
        GoTo CreateJetDBFile_Exit
      End If
    End If

    ' Create a new instance of the ADOX Catalog object
    lADOXCatlg = New CatalogClass

    ' The Create method of the ADOX Catalog object will automatically
    ' create a new Microsoft Access database file based on the Provider
    ' parameter and the Data Source parameter of the connect string.
    lADOXConnectString = _
          "Provider=Microsoft.Jet.OLEDB.4.0;" & _
          "Data Source='" & FilePath & "';"

    ' Attach the param connect string to the Catalog's ActiveConnection property
    lADOXCatlg.Create(lADOXConnectString)

    Trace.WriteLine(cMyMethod & " JetDBFile created")
    lReturn = True
  Catch lExcept As Exception
    Trace.WriteLine(cMyMethod & " " & lExcept.Message)
    Trace.WriteLine(cMyMethod & " Stack :-")
    Trace.WriteLine(lExcept.StackTrace)
    ' The exception is rethrown with its stack intact after being logged. Callers therefore see
    ' either True, False for an existing file left alone, or an exception.
    Throw
  Finally

    ' While any ADOX Catalog object is still in scope
    ' as we are to return from this method, explicitly unbind
    ' it from its live ADO Connection (instantiated above)
    ' Leaving ADO Connections to dangle and rely on them to clean
    ' themselves up at some later time (usually during garbage
    ' collection) will result in extra references being prolonged
    ' on the underlying Access database file
    If (lADOXCatlg IsNot Nothing) Then
      lADOXCatlg = Nothing
    End If
  End Try

CreateJetDBFile_Exit:
  Return lReturn
End Function

'*---------------------------------------------------------------------
'** ReMakeJetDBLinks
'** Purpose: Creates links to a Jet DB Sewt using ADOX
'** Inputs:   string  : full LinkMaster db path. 
'**           string  : full Link filename + path
'** Returns:  boolean
'** Note:     Throws Exception on error.
'**          THIS ROUTINE WILL OVER WRITE A LINK IF IT EXISTS
'*---------------------------------------------------------------------
Public Function ReMakeJetDBLinks(ByVal LinkMaster As String, _
                                 ByVal LinkFileName As String) As Boolean

  Const cMyMethod As String = cMyClass & "ReMakeJetDBLinks"
  Dim lADOXCatlg As Catalog = Nothing
  Dim lADOXCatlgMast As Catalog = Nothing
  Dim lNewTbl As Table = Nothing
  Dim lExistTbl As Table = Nothing
  Dim lADOConnectLink As ADODB.Connection = Nothing
  Dim lADOConnectMast As ADODB.Connection = Nothing
  Dim lReturn As Boolean = False

  Try
    Trace.WriteLine(cMyMethod & " '" & LinkMaster & "' '" & LinkFileName & "'")

    ' The Nothing checks come before the Length checks, because reading Length on Nothing would
    ' throw. Either missing value returns False without opening any connection.
    If LinkMaster Is Nothing Or LinkFileName Is Nothing Then
      Trace.WriteLine(cMyMethod & " LinkMaster / LinkFileName not set")
      GoTo ReMakeJetDBLinks_Exit
    End If

    If LinkFileName.Length = 0 Or LinkMaster.Length = 0 Then
      Trace.WriteLine(cMyMethod & " LinkMaster / LinkFileName not set")
      GoTo ReMakeJetDBLinks_Exit
    End If

    lADOConnectLink = New ADODB.Connection
    Dim lConnString As String = _
            "Provider=Microsoft.Jet.OLEDB.4.0;" & _
            "Data Source=" & LinkFileName & ";"
    ' The link file connection is read only to enumerate its tables. The master connection opened
    ' next is the one whose catalog is changed.
    lADOConnectLink.Open(lConnString)

    lADOConnectMast = New ADODB.Connection
    lConnString = _
            "Provider=Microsoft.Jet.OLEDB.4.0;" & _
            "Data Source=" & LinkMaster & ";"
    lADOConnectMast.Open(lConnString)

    lADOXCatlgMast = New CatalogClass
    lADOXCatlg = New CatalogClass

    ' Each catalog works through an already open connection rather than opening its own. That is
    ' why both connections are closed explicitly in the Finally block.
    lADOXCatlgMast.ActiveConnection = lADOConnectMast
    lADOXCatlg.ActiveConnection = lADOConnectLink

    ' Only entries of type "TABLE", which are ordinary user tables, are relinked. System tables,
    ' views and tables that are already links in the data file are skipped.
    For Each lExistTbl In lADOXCatlg.Tables
      If lExistTbl.Type = "TABLE" Then
        Try
          ' The Tables indexer throws when no table of that name exists in the master. Swallowing
          ' that leaves lNewTbl as Nothing, because it is reset after every use.
          lNewTbl = lADOXCatlgMast.Tables(lExistTbl.Name)
        Catch lExcept As Exception
          ' Don't care
        End Try

        If Not lNewTbl Is Nothing Then
          ' Any master table with the same name is dropped before its link is made, whether it was
          ' a link or a local table. For example, if the data file holds Customers and Orders, the
          ' master ends up with links named Customers and Orders that point at LinkFileName,
          ' whatever it held under those names before.
          lADOXCatlgMast.Tables.Delete(lExistTbl.Name)
          lNewTbl = Nothing
        End If

        lNewTbl = New TableClass
        ' The table must belong to the master catalog before the Jet provider properties below can
        ' be read or set on it.
        lNewTbl.ParentCatalog = lADOXCatlgMast
        lNewTbl.Name = lExistTbl.Name

        ' Setting these three properties makes Append create a linked table that refers to the
        ' remote table of the same name in LinkFileName, instead of an empty local table.
        lNewTbl.Properties("Jet OLEDB:Remote Table Name").Value = lExistTbl.Name
        lNewTbl.Properties("Jet OLEDB:Link Datasource").Value = LinkFileName
        lNewTbl.Properties("Jet OLEDB:Create Link").Value = True

        Trace.WriteLine(cMyMethod & " Creating link " & lExistTbl.Name)
        lADOXCatlgMast.Tables.Append(lNewTbl)
        lNewTbl = Nothing
      End If
    Next

    lReturn = True
  Catch lExcept As Exception
    Trace.WriteLine(cMyMethod & " " & lExcept.Message)
    ' The exception is rethrown after logging, so Main's Catch sets exit code 100. Any links
    ' already appended stay in the master.
    Throw
  Finally

    ' While any ADOX Catalog object is still in scope
    ' as we are to return from this method, explicitly unbind
    ' it from its live ADO Connection (instantiated above)
    ' Leaving ADO Connections to dangle and rely on them to clean
    ' themselves up at some later time (usually during garbage
    ' collection) will result in extra references being prolonged
    ' on the underlying Access database file
    If (lADOXCatlgMast IsNot Nothing) Then
      lADOXCatlgMast = Nothing
    End If

    If (lNewTbl IsNot Nothing) Then
      lNewTbl = Nothing
    End If

    If (lADOXCatlg IsNot Nothing) Then
      lADOXCatlg = Nothing
    End If

    If (lExistTbl IsNot Nothing) Then
      lExistTbl = Nothing
    End If

    ' The catalogs are released before their connections are closed. Closing the connections is
    ' what lets Jet release its hold on both database files.
    If (lADOConnectLink IsNot Nothing) Then
      lADOConnectLink.Close()
      lADOConnectLink = Nothing
    End If

    If (lADOConnectMast IsNot Nothing) Then
      lADOConnectMast.Close()
      lADOConnectMast = Nothing
    End If
  End Try

ReMakeJetDBLinks_Exit:
  Return lReturn
End Function

'*---------------------------------------------------------------------
'** Purpose: compact a jet database
'** Inputs:  : String        : name of the source db file
'**          : String        : name of the dest db file
'** Outputs: Nothing
'** Returns: True/False
'*---------------------------------------------------------------------
Public Function CompactJetDataBase(ByVal SourceFileName As String, _
                                   ByVal DestFileName As String) As Boolean

  Try
    ' The function name serves as its result variable. The result stays False unless
    ' CompactDatabase returns, and an exception is logged and never rethrown.
    CompactJetDataBase = False

    Dim jro As New JetEngine

    Trace.WriteLine(cMyClass & "CompactJetDataBase Start Compress of '" & _
                  SourceFileName & "'")

    Trace.WriteLine(cMyClass & "CompactJetDataBase To '" & DestFileName & "'")

    ' JRO reads the source and writes a compacted copy to the destination. The destination is not
    ' allowed to exist already, so a leftover file makes this call throw and the function return
    ' False.
    jro.CompactDatabase( _
          "Provider=Microsoft.Jet.OLEDB.4.0;" & _
          "Data Source='" & SourceFileName & "'", _
          "Provider=Microsoft.Jet.OLEDB.4.0;" & _
          "Data Source='" & DestFileName & "'")

    Trace.WriteLine(cMyClass & "CompactJetDataBase Complete")

    CompactJetDataBase = True
  Catch lExcept As Exception
    Trace.WriteLine(cMyClass & "CompactJetDataBase Err " & lExcept.Message)
  End Try

End Function

End Module                                'JetUtils

'*****************************************************************************************************
'* Purpose:     override TraceListener to add timestamps
'*****************************************************************************************************
Public Class LogMsgTraceListener
  Inherits TraceListener

  ''' <summary>
  ''' The listener owns both the open writer and the switch. The switch decides which messages reach
  ''' the writer.
  ''' </summary>
  Private mLogFileName As String            'full path name of current log file
  Private mFile As StreamWriter             'output file stream
  Private mTraceSwitch As TraceSwitch       'listener switch control

  '*---------------------------------------------------------------------
  '** Purpose: create a switch control for us
  '** Inputs:  Nothing
  '** Outputs: Nothing
  '** Returns: Nothing
  '*---------------------------------------------------------------------
  Public Sub New()
    ' The switch starts at Error, even if a "LogMsg" switch value is configured elsewhere. Main
    ' replaces it through the TraceLevel property only when a higher level is configured.
    MyBase.New()

    '--- setup our trace control switch
    '** Options
    '*   Off
    '*   Error     - Trace.WriteLineIf(TextSwitch.Trace.Level >= TraceLevel.Error, "whatever")
    '*   Warning
    '*   Info
    '*   Verbose
    mTraceSwitch = New TraceSwitch("LogMsg", "LogMsg trace control")

    ': set initial level default to error
    mTraceSwitch.Level = TraceLevel.Error     'default to errro level

  End Sub

  '*---------------------------------------------------------------------
  '** Purpose: open our log file
  '** Inputs:  String Name      : fully qualified name of log file
  '** Outputs: nothing
  '** Returns: Boolean         : true= when the log file was opened
  '*---------------------------------------------------------------------
  Public Function OpenLogFile(ByVal Name As String) As Boolean

    OpenLogFile = False

    Try
      ' Any earlier log is flushed and closed, so calling this a second time switches output to
      ' the new file rather than leaking the old writer.
      If (mFile IsNot Nothing) Then
        mFile.Flush()
        mFile.Close()
      End If

      ' AppendText creates the file if it is missing and otherwise appends, so successive runs
      ' build one continuous log.
      mFile = IO.File.AppendText(Name)
      mLogFileName = Name
      OpenLogFile = True
    Catch lExcept As Exception
      ' Failure is shown in a message box because no log exists yet to record it. The function
      ' then returns False.
      MsgBox("OpenLogFile: '" & Name & "' error " & lExcept.Message)
    End Try

  End Function

  '*---------------------------------------------------------------------
  '** Purpose: set/get trace level
  '** Inputs:  TraceLevel: new level 
  '** Outputs: na
  '** Returns: TraceLevel: value set
  '*---------------------------------------------------------------------
  Public Property TraceLevel() As TraceLevel
    Get
      ' This reads and writes the switch directly, so a change takes effect for the very next
      ' message.
      TraceLevel = mTraceSwitch.Level
    End Get
    Set(ByVal Value As TraceLevel)
      mTraceSwitch.Level = Value
    End Set
  End Property

  '*****************************************************************************************************
  '***** Overrides
  '*****************************************************************************************************

  Public Overrides Sub Write(ByVal message As String)

    ' Plain Write adds no timestamp, prefix or line break. Write errors are swallowed so that
    ' tracing can never interrupt the operation being traced.
    If mFile Is Nothing Then Exit Sub
    If mTraceSwitch.Level = TraceLevel.Off Then   'do not write when tracing is off
      Exit Sub
    End If

    Try
      mFile.Write(message.ToCharArray, 0, message.Length)
    Catch lExcept As Exception
    End Try

  End Sub

  '*
  '* Purpose: Write the trace message based upon the catagory
  '*         V verbose
  '*         I info
  '*         W warning
  '*         E error
  '* Inputs:  string        message
  '*          string        category
  '*
  Public Overrides Sub Write(ByVal message As String, ByVal category As String)

    ' Categorised Write follows the same filtering rule as categorised WriteLine, but the text is
    ' written without a prefix.
    If mFile Is Nothing Then Exit Sub
    If CheckSwitchLevel(category) Then 'We match so write to the file
      Try
        mFile.Write(message.ToCharArray, 0, message.Length)
      Catch lExcept As Exception
      End Try
    End If
  End Sub

  '*---------------------------------------------------------------------
  '** Purpose: Write the trace message based upon the log file then append LF
  '** Inputs:  string: message
  '** Outputs: na
  '** Returns: na
  '*---------------------------------------------------------------------
  Public Overrides Sub WriteLine(ByVal message As String)

    If mFile Is Nothing Then Exit Sub
    If mTraceSwitch.Level = TraceLevel.Off Then   'do not write when tracing is off
      Exit Sub
    End If

    ' An uncategorised line is filtered only by Off and is written with an empty category field.
    WriteLineToFile(message, "")

  End Sub

  '*---------------------------------------------------------------------
  '** Purpose: Write the trace message based upon the catagory
  '** Inputs:  string: message
  '**          string: category
  '**              V verbose
  '**              I info
  '**              W warning
  '**              E error
  '** Outputs: na
  '** Returns: na
  '*---------------------------------------------------------------------
  Public Overrides Sub WriteLine(ByVal message As String, ByVal category As String)

    If mFile Is Nothing Then Exit Sub
    If CheckSwitchLevel(category) Then
      WriteLineToFile(message, category)
    End If

  End Sub

  '*----------------  End of Overrides  ----------------*

  '*---------------------------------------------------------------------
  '** Purpose: check if switch level has been met
  '** Inputs:  String: category
  '**              V verbose
  '**              I info
  '**              W warning
  '**              E error
  '** Outputs: na
  '** Returns: boolean: True=verb mess that meets level
  '*---------------------------------------------------------------------
  Private Function CheckSwitchLevel(ByVal category As String) As Boolean

    CheckSwitchLevel = False

    If mTraceSwitch.Level = TraceLevel.Off Then
      Return False
    End If

    ' The check is case-insensitive. With the level at Warning, "E" and "W" are written while "I"
    ' and "V" are dropped. Any other category text is always written unless the level is Off.
    Select Case category.ToUpper
      Case "E"
        If mTraceSwitch.TraceError Then CheckSwitchLevel = True
      Case "W"
        If mTraceSwitch.TraceWarning Then CheckSwitchLevel = True
      Case "I"
        If mTraceSwitch.TraceInfo Then CheckSwitchLevel = True
      Case "V"
        If mTraceSwitch.TraceVerbose Then CheckSwitchLevel = True
      Case Else
        CheckSwitchLevel = True 'default to write the info
    End Select

  End Function

  '*---------------------------------------------------------------------
  '** Purpose: Do the write with process id, thread id and timestamp
  '** Inputs:  string  : message
  '**          string  : category
  '** Returns: boolean : not set
  '*---------------------------------------------------------------------
  Private Function WriteLineToFile(ByVal message As String, ByVal category As String) As Boolean
    Dim lCurProcess As Process
    Dim lDate As DateTime
    Dim lThreadID As Integer
    Dim lMessage As String

    lCurProcess = Process.GetCurrentProcess    'get current processid
    lDate = DateTime.Now

    ' On .NET the hash code of a Thread is its managed thread id, so that id is what appears in
    ' each line prefix.
    lThreadID = Threading.Thread.CurrentThread.GetHashCode
    ' Each line becomes "(pid.ttt)MM/dd HH:mm:ss category message". The ")" inside the format
    ' string is copied literally. For example, process 4321 and thread 7 writing category E give
    ' "(4321.007)" followed by the time, "E" and the text. An empty category leaves two spaces
    ' before the text.
    lMessage = "(" & lCurProcess.Id & "." & Format(lThreadID, "000") & _
          lDate.ToString(")MM/dd HH:mm:ss ") & category & " " & message

    '------------------------------------------------------------------------------------
    'If an exception happen in the try socope then flush the write will not work.
    '------------------------------------------------------------------------------------
    Try
      ' The writer is locked so that lines from different threads do not interleave. The lock is
      ' waited on for at most one second, after which the line is written anyway without it.
      If Threading.Monitor.TryEnter(mFile, 1000) Then
        mFile.WriteLine(lMessage.ToCharArray, 0, lMessage.Length)
        ' Flushing after every line keeps the log complete even if the process ends abruptly. Each
        ' line is written and flushed before any later step runs.
        mFile.Flush()
        Threading.Monitor.Exit(mFile)
      Else
        ' Take a shot. Still Write to the file. 
        mFile.WriteLine(lMessage.ToCharArray, 0, lMessage.Length)
        mFile.Flush()
      End If
    Catch lExcept As Exception
    End Try

  End Function
End Class
