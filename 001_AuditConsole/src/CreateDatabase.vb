Imports System.IO
Imports System.Data.OleDb

Public Class CreateDatabase

    ''' <summary>
    ''' Prefix for every Trace message so that output from this class can be picked out of a shared
    ''' trace log.
    ''' </summary>
    Private Const cMyClass As String = "CreateDatabase."

    ''' <summary>
    ''' Selects how Start prepares databases: Jet creates and uses three separate files, while MSQL
    ''' sends all sections through ConnectionString.
    ''' </summary>
    Public Enum DB_Type
        Jet
        MSQL
    End Enum

    ''' <summary>
    ''' Stays empty on success. It gets a message when Start fails, including the "Stop requested"
    ''' text raised by MakeDatabaseSection, so callers should read it after the completion callback
    ''' runs.
    ''' </summary>
    Public Result As String = ""
    ''' <summary>
    ''' Checked before each script line in MakeDatabaseSection. Setting it from another thread makes
    ''' the current section throw, and no later section or the import history upgrade runs.
    ''' </summary>
    Public StopNow As Boolean = False

    ' per section counters
    Private m_LinesToProcess As Integer
    ''' <summary>
    ''' Lines counted across every section run in this Start call. MakeDatabaseSection increments it
    ''' and UpdateStatus turns it into a percentage of m_LinesToProcess.
    ''' </summary>
    Private m_LinesSoFar As Integer
    ''' <summary>
    ''' Last percentage raised through StatChanged, so the event fires only when the whole-number
    ''' value changes.
    ''' </summary>
    Private m_LastSent As Integer


    ' callback method when complete
    Private m_CallBackMethod As CreateDBComplete

    ''' <summary>
    ''' Path of the schema script. It is reopened and read from the top once per section counted and
    ''' once per section run.
    ''' </summary>
    Private m_DDLSchemaFile As String
    Private m_SQLType As DB_Type
    Private m_JetSoftwareFileName As String
    Private m_JetSystemFileName As String
    Private m_JetUserDBFileName As String
    Private m_ConnectionString As String
    ''' <summary>
    ''' When False, the SOFTWARE and SYSTEM sections run only against Jet files that Start has just
    ''' created. It has no effect for MSQL.
    ''' </summary>
    Private m_ReMakeAll As Boolean = False
    ''' <summary>
    ''' Only affects non-DROP statements. DROP failures are always swallowed, whatever this is set
    ''' to.
    ''' </summary>
    Private m_IgnoreSQLErrors As Boolean = False
    ''' <summary>
    ''' Raised with a whole-number percent from UpdateStatus as script lines are processed.
    ''' </summary>
    Public Event StatChanged As CreateDBEventHandler

    ''' <summary>
    ''' The callback is invoked from Start's Finally block, so it runs once per Start call on
    ''' success, failure, early exit or stop.
    ''' </summary>
    Public Sub New(ByVal cb As CreateDBComplete)
        ' set up a callback sub here
        ' routine in here that gets called upon completion
        m_CallBackMethod = cb
    End Sub

    Public Property IgnoreSQLErrors() As Boolean
        Get
            Return m_IgnoreSQLErrors
        End Get
        Set(ByVal Value As Boolean)
            m_IgnoreSQLErrors = Value
        End Set
    End Property

    Public Property DDLSchemaFile() As String
        Get
            Return m_DDLSchemaFile
        End Get
        Set(ByVal Value As String)
            m_DDLSchemaFile = Value
        End Set
    End Property

    ' Should I ignore user entries and software before over writing with my
    ' own clean data
    Public Property ReMakeAll() As Boolean
        Get
            Return m_ReMakeAll
        End Get
        Set(ByVal Value As Boolean)
            m_ReMakeAll = Value
        End Set
    End Property

    Public Property DBType() As DB_Type
        Get
            Return m_SQLType
        End Get
        Set(ByVal Value As DB_Type)
            m_SQLType = Value
        End Set
    End Property

    Public Property JetSoftwareFileName() As String
        Get
            Return m_JetSoftwareFileName
        End Get
        Set(ByVal Value As String)
            m_JetSoftwareFileName = Value
        End Set
    End Property

    Public Property JetSystemFileName() As String
        Get
            Return m_JetSystemFileName
        End Get
        Set(ByVal Value As String)
            m_JetSystemFileName = Value
        End Set
    End Property


    Public Property JetUserDBFileName() As String
        Get
            Return m_JetUserDBFileName
        End Get
        Set(ByVal Value As String)
            m_JetUserDBFileName = Value
        End Set
    End Property

    Public Property ConnectionString() As String
        Get
            Return m_ConnectionString
        End Get
        Set(ByVal Value As String)
            m_ConnectionString = Value
        End Set
    End Property

    ''' <summary>
    ''' Computes the percentage from the running counters. For example, 13 of 40 lines gives 32.5,
    ''' which CInt rounds to even as 32, and 14 of 40 gives 35. If m_LinesToProcess is zero, the
    ''' division gives NaN or infinity, CInt throws, and the Catch only logs it, so no event is
    ''' raised.
    ''' </summary>
    Private Sub UpdateStatus()
        Try
            Dim mCalced As Double = (CDbl(m_LinesSoFar) / CDbl(m_LinesToProcess)) * 100
            Dim mToSend As Integer = CInt(mCalced)
            If mToSend <> m_LastSent Then
                Dim pNewMsg As New CreateDBEventArgs(mToSend)
                RaiseEvent StatChanged(Me, pNewMsg)
                m_LastSent = mToSend
            End If
        Catch ex As Exception
            Utils.LogError("CreateDatabase.UpdateStatus", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Totals the lines of every section that will run before running any of them, so progress is a
    ''' share of the whole job. It then runs the sections in SOFTWARE, SYSTEM, USER order and
    ''' finally relinks import history in the user database.
    ''' </summary>
    Public Sub Start()
        ' Based on our database type
        Dim mJetSoftwareCreated, mJetSystemCreated As Boolean
        Try
            ' All progress counters are reset so each Start reports from zero.
            m_LinesToProcess = 0
            m_LinesSoFar = 0
            m_LastSent = 0

            Trace.WriteLine(cMyClass & "Start")
            ' Based on our database type
            Select Case m_SQLType
                Case DB_Type.Jet
                    ' Exit Sub inside the Try still runs the Finally block, so the callback fires
                    ' even on this early return.
                    If m_JetSoftwareFileName Is Nothing Or m_JetSystemFileName Is Nothing Or m_JetUserDBFileName Is Nothing Then
                        Result = "Not all file names set"
                        Trace.WriteLine(cMyClass & "Start " & Result)
                        Exit Sub
                    End If
                    ' Create jet files if they do not already exist
                    mJetSoftwareCreated = False
                    mJetSystemCreated = False
                    Dim pIsJet4 As Boolean
                    If Not File.Exists(m_JetSoftwareFileName) Then
                        ' The failure message depends on pIsJet4 as it stands after the call.
                        If Not Utils.CreateJetDBFile(m_JetSoftwareFileName, True, pIsJet4) Then
                            If pIsJet4 Then
                                Result = "Failed to access Jet 4 Libraries"
                            Else
                                Result = "Failed to create '" & m_JetSoftwareFileName & "'"
                            End If
                            Trace.WriteLine(cMyClass & "Start " & Result)
                            Exit Sub
                        Else
                            mJetSoftwareCreated = True
                        End If
                    End If
                    If Not File.Exists(m_JetSystemFileName) Then
                        If Not Utils.CreateJetDBFile(m_JetSystemFileName, True, pIsJet4) Then
                            If pIsJet4 Then
                                Result = "Failed to access Jet 4 Libraries"
                            Else
                                Result = "Failed to create '" & m_JetSystemFileName & "'"
                            End If
                            Trace.WriteLine(cMyClass & "Start " & Result)
                            Exit Sub
                        Else
                            mJetSystemCreated = True
                        End If
                    End If
                    ' A newly created user file needs no flag, because the USER section runs on
                    ' every Jet pass anyway.
                    If Not File.Exists(m_JetUserDBFileName) Then
                        If Not Utils.CreateJetDBFile(m_JetUserDBFileName, True, pIsJet4) Then
                            If pIsJet4 Then
                                Result = "Failed to access Jet 4 Libraries"
                            Else
                                Result = "Failed to create '" & m_JetUserDBFileName & "'"
                            End If
                            Trace.WriteLine(cMyClass & "Start " & Result)
                            Exit Sub
                        End If
                    End If
                    ' Rebuilds all three files from the script, even files that already existed.
                    If m_ReMakeAll Then
                        Trace.WriteLine(cMyClass & "Start ReMakeAll")
                        m_LinesToProcess += LinesInSection("SOFTWARE")
                        m_LinesToProcess += LinesInSection("SYSTEM")
                        m_LinesToProcess += LinesInSection("USER")
                        MakeDatabaseSection("Provider=Microsoft.Jet.OLEDB.4.0;" & "Data Source=" & m_JetSoftwareFileName, "SOFTWARE")
                        MakeDatabaseSection("Provider=Microsoft.Jet.OLEDB.4.0;" & "Data Source=" & m_JetSystemFileName, "SYSTEM")
                        MakeDatabaseSection("Provider=Microsoft.Jet.OLEDB.4.0;" & "Data Source=" & m_JetUserDBFileName, "USER")
                    Else
                        ' Existing software and system files are left untouched, and only newly
                        ' created ones get their section.
                        If mJetSoftwareCreated Then
                            m_LinesToProcess += LinesInSection("SOFTWARE")
                        End If
                        If mJetSystemCreated Then
                            m_LinesToProcess += LinesInSection("SYSTEM")
                        End If
                        m_LinesToProcess += LinesInSection("USER")
                        If mJetSoftwareCreated Then
                            MakeDatabaseSection("Provider=Microsoft.Jet.OLEDB.4.0;" & "Data Source=" & m_JetSoftwareFileName, "SOFTWARE")
                        End If
                        If mJetSystemCreated Then
                            MakeDatabaseSection("Provider=Microsoft.Jet.OLEDB.4.0;" & "Data Source=" & m_JetSystemFileName, "SYSTEM")
                        End If
                        MakeDatabaseSection("Provider=Microsoft.Jet.OLEDB.4.0;" & "Data Source=" & m_JetUserDBFileName, "USER")
                    End If
                    ' Runs only if every section above finished. A thrown error or a stop skips it
                    ' and goes straight to the Catch.
                    UpgradeImportHistory("Provider=Microsoft.Jet.OLEDB.4.0;" & "Data Source=" & m_JetUserDBFileName)
                Case DB_Type.MSQL
                    ' No files are created for SQL Server. All three sections run against the same
                    ' connection string.
                    m_LinesToProcess += LinesInSection("SOFTWARE")
                    m_LinesToProcess += LinesInSection("SYSTEM")
                    m_LinesToProcess += LinesInSection("USER")
                    MakeDatabaseSection(m_ConnectionString, "SOFTWARE")
                    MakeDatabaseSection(m_ConnectionString, "SYSTEM")
                    MakeDatabaseSection(m_ConnectionString, "USER")
                    UpgradeImportHistory(m_ConnectionString)
                Case Else
            End Select
        Catch ex As Exception
            ' Any section error that escapes, including a stop request, ends up here and is
            ' reported only through Result.
            Result = ex.Message
            Trace.WriteLine(cMyClass & "Start " & ex.Message)
        Finally
            Trace.WriteLine(cMyClass & "Start " & "(Complete)")
            If Not m_CallBackMethod Is Nothing Then
                m_CallBackMethod.Invoke()
            End If
        End Try
    End Sub

    ' version 1 of the Audit Console will only have the machines audit ID 
    ' against the imported files
    ' version 3 will also have the AID (computer specific)
    ' therefore I can upgrade from version 1 to version 3 in one previous section
    Private Sub UpgradeImportHistory(ByVal ConnectionString As String)

        ' Only for use with ##DATABASE# USER
        Dim mAssetID As String
        ' Reads every asset into a map keyed by its AssetID, with backslashes turned into
        ' underscores and letters made upper case. For example, "Domain\PC01" becomes
        ' "DOMAIN_PC01".
        Dim mAID As Integer
        Dim mAssets As New Hashtable
        Dim pDT, pDT2 As New DataTable
        Dim mSQL, mSQL2 As String
        Dim pRow, pRow2 As DataRow
        Dim pAdaptor, pAdaptor2 As OleDbDataAdapter
        Dim pConnect As OleDbConnection
        Try

            pConnect = New OleDbConnection(ConnectionString)

            ' Open
            pConnect.Open()
            ' Any failure in this method, such as a duplicate key in mAssets.Add, only writes a
            ' trace line. Result is not set and the callback still fires from Start.
            mSQL = ("SELECT AID, AssetID FROM Asset")
            pAdaptor = New OleDbDataAdapter(mSQL, pConnect)
            pAdaptor.Fill(pDT)
            For Each pRow In pDT.Rows
                mAssetID = pRow.Item("AssetID").ToString.Replace("\"c, "_"c).ToUpper
                mAssets.Add(mAssetID, CInt(pRow.Item("AID")))
            Next
            ' Only try and fix those with no AID
            mSQL2 = ("SELECT RowID, ImportFile FROM ImportHistory WHERE AID IS NULL")
            pAdaptor2 = New OleDbDataAdapter(mSQL2, pConnect)
            pAdaptor2.Fill(pDT2)
            ' For each ImportHistory row with no AID, the upper-cased file name is searched for
            ' every asset key. "C:\AUDITS\DOMAIN_PC01.XML" contains "DOMAIN_PC01", so that row
            ' gets its asset's AID.
            For Each pRow2 In pDT2.Rows
                mSQL2 = pRow2.Item("ImportFile").ToString.ToUpper
                Dim mBestID As String = Nothing
                For Each mAssetID In mAssets.Keys
                    ' A row whose name contains several keys takes the AID of the longest
                    ' matching key, and is updated once.
                    If mSQL2.IndexOf(mAssetID) > -1 Then
                        If mBestID Is Nothing OrElse mAssetID.Length > mBestID.Length Then
                            mBestID = mAssetID
                        End If
                    End If
                Next
                If Not mBestID Is Nothing Then
                    mAID = CInt(mAssets(mBestID))
                    ' Both values are integers from CInt, so the formatted SQL contains only
                    ' numbers.
                    mSQL = String.Format("UPDATE ImportHistory SET AID = {0} WHERE RowID = {1}", mAID, CInt(pRow2.Item("RowID")))
                    Dim MyCommand2 As New OleDbCommand(mSQL, pConnect)
                    MyCommand2.ExecuteNonQuery()
                End If
            Next

            ' Close
            pConnect.Close()
            pConnect = Nothing

        Catch ex As Exception
            Trace.WriteLine(cMyClass & "UpgradeImportHistory " & ex.Message)
        Finally
            If Not pConnect Is Nothing Then
                pConnect.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Reads the whole script and executes only the lines between a "##DATABASE# name" header
    ''' matching SectionToMake and the next header. Every line in the section, including the header,
    ''' blanks and comments, advances progress, which matches what LinesInSection counted.
    ''' </summary>
    Private Sub MakeDatabaseSection(ByVal ConnectionString As String, ByVal SectionToMake As String)

        Trace.WriteLine(cMyClass & "MakeDatabaseSection " & SectionToMake & " " & ConnectionString)
        Dim MyConnection As OleDbConnection = Nothing
        Dim mNextLine As String
        Dim mStreamReader As StreamReader = Nothing
        Dim mSectionVal As String
        Dim mProcessThisSection As Boolean
        Dim MyCommand As OleDbCommand

        Try
            mProcessThisSection = False

            mStreamReader = File.OpenText(m_DDLSchemaFile)

            MyConnection = New OleDbConnection(ConnectionString)
            MyConnection.Open()

            While mStreamReader.Peek > -1
                If StopNow Then
                    Trace.WriteLine(cMyClass & "MakeDatabaseSection Stop requested")
                    ' The exception passes through the Catch below to Start, which records its
                    ' message in Result.
                    Throw New ApplicationException("Stop requested")
                End If
                ' read the DUMP files
                mNextLine = Trim(mStreamReader.ReadLine)
                ' A header must be longer than 12 characters and begin with exactly "##DATABASE#
                ' ". The name after it is upper-cased and trimmed before comparison, so
                ' "##DATABASE# user" selects USER.
                If mNextLine.Length > 12 Then
                    If mNextLine.Substring(0, 12) = "##DATABASE# " Then
                        mSectionVal = mNextLine.ToUpper.Substring(12).Trim
                        mProcessThisSection = False
                        If mSectionVal = SectionToMake Then
                            mProcessThisSection = True
                        End If
                    End If
                End If
                If m_SQLType = DB_Type.Jet Then
                    If mNextLine.Length >= 7 Then
                        ' Handled on every Jet section pass, whichever section is active. The
                        ' connection is closed while the links between the user file and the
                        ' software and system files are rebuilt, and then reopened for the
                        ' remaining lines.
                        If mNextLine.Substring(0, 7) = "##LINK#" Then
                            MyConnection.Close()
                            Utils.ReMakeJetDBLinks(m_JetUserDBFileName, m_JetSoftwareFileName)
                            Utils.ReMakeJetDBLinks(m_JetUserDBFileName, m_JetSystemFileName)
                            MyConnection.Open()
                        End If
                    End If

                End If
                ' Skip comments
                If mNextLine.Length > 1 And Not mNextLine.StartsWith("#") Then
                    If mProcessThisSection Then

                        Select Case m_SQLType
                            Case DB_Type.Jet
                            Case DB_Type.MSQL
                                ' Adapts the Jet-flavoured script for SQL Server by swapping the
                                ' date function and removing "WITH PRIMARY". Jet lines run
                                ' unchanged.
                                mNextLine = mNextLine.Replace("Now()", "getdate()")
                                mNextLine = mNextLine.Replace("WITH PRIMARY", "")
                            Case Else
                        End Select
                        Trace.WriteLine(cMyClass & "MakeDatabaseSection SQL ->" & mNextLine & "<-", "V")
                        MyCommand = New OleDbCommand(mNextLine, MyConnection)

                        ' The match is case-sensitive and anywhere in the line, so any statement
                        ' containing "DROP" has its errors ignored.
                        If mNextLine.IndexOf("DROP") >= 0 Then
                            Try
                                MyCommand.ExecuteNonQuery()
                            Catch ex As Exception
                                ' Ignore DROP commands failing as the table probably does not exist
                            End Try
                        Else
                            Try
                                MyCommand.ExecuteNonQuery()
                            Catch ex As Exception
                                Trace.WriteLine(cMyClass & "MakeDatabaseSection Err " & ex.Message)
                                If Not m_IgnoreSQLErrors Then
                                    ' Rethrowing ends this section and, through Start, every later
                                    ' step.
                                    Throw
                                End If
                            End Try
                        End If
                    End If
                End If

                ' Increment our current progress
                If mProcessThisSection Then
                    m_LinesSoFar += 1
                    UpdateStatus()
                End If
            End While

        Catch ex As Exception
            Trace.WriteLine(cMyClass & "MakeDatabaseSection Err " & ex.Message)
            Throw
        Finally
            If Not mStreamReader Is Nothing Then
                ' close stream
                mStreamReader.Close()
                mStreamReader = Nothing
            End If
            If Not MyConnection Is Nothing Then
                MyConnection.Close()
                MyConnection = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Counts the lines from the matching header up to the next header, including the header
    ''' itself, using the same header test as MakeDatabaseSection but on untrimmed lines. It returns
    ''' 0 when the section is absent.
    ''' </summary>
    Private Function LinesInSection(ByVal Section As String) As Integer

        Dim mNextLine As String
        Dim mSectionVal As String
        Dim mProcessThisSection As Boolean
        Dim mStreamReader As StreamReader = Nothing
        mProcessThisSection = False
        LinesInSection = 0
        Try
            mStreamReader = File.OpenText(m_DDLSchemaFile)
            While mStreamReader.Peek <> -1
                mNextLine = mStreamReader.ReadLine
                If mNextLine.Length > 12 Then
                    If mNextLine.Substring(0, 12) = "##DATABASE# " Then
                        mSectionVal = mNextLine.ToUpper.Substring(12).Trim
                        mProcessThisSection = False
                        If mSectionVal = Section Then
                            mProcessThisSection = True
                        End If
                    End If
                End If
                If mProcessThisSection Then
                    LinesInSection += 1
                End If
            End While
        Catch ex As Exception
            Trace.WriteLine(cMyClass & "LinesInSection Err " & ex.Message)
            ' A missing or unreadable script throws out to Start before any section runs.
            Throw
        Finally
            If Not mStreamReader Is Nothing Then
                ' close stream
                mStreamReader.Close()
            End If
        End Try
        Trace.WriteLine(cMyClass & "LinesInSection Lines = " & CStr(LinesInSection))
    End Function
End Class
