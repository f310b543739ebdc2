Imports System.Xml

Public Class LoadAsset

    ''' <summary>
    ''' Prefix for every trace line and LogError source name, so output from this class can be told
    ''' apart from other classes.
    ''' </summary>
    Private Const cMyClass As String = "LoadAsset."
    ''' <summary>
    ''' Empty means success. Each public routine clears it at the start and sets it to a message
    ''' when a precondition fails or an exception is caught. Callers read it through Result once the
    ''' callback fires.
    ''' </summary>
    Private m_Result As String

    ''' <summary>
    ''' Invoked at the very end of each public routine, after early exits as well as full runs. A
    ''' Nothing delegate is skipped.
    ''' </summary>
    Private m_CallBackMethod As LoadAssetComplete
    ''' <summary>
    ''' The document being scanned. LoadINVFile and CheckINVFile replace it with the document parsed
    ''' from the file, and when ClearAssetAfterLoad is set LoadINVFile removes each AuditMachine
    ''' from it as the machine is processed.
    ''' </summary>
    Private m_DocToLoad As XmlDocument
    Private m_InvToLoad As String
    Private m_db As DBAccess
    ''' <summary>
    ''' Snapshot of the tracked column values stored for the asset before this load, with one
    ''' DataTable per tracked table. CollectCurrentAssetValues fills it, and UpdateChanges compares
    ''' it with m_dsNew.
    ''' </summary>
    Private m_dsCurrent As DataSet
    ''' <summary>
    ''' Schema-only clone of m_dsCurrent that receives the values of the current load. It stays
    ''' Nothing for a new asset, because Init clears it and only CollectCurrentAssetValues creates
    ''' it. That makes CollectNewAssetValues and UpdateChanges do nothing for a first-time asset.
    ''' </summary>
    Private m_dsNew As DataSet
    ''' <summary>
    ''' Rows of table name, column name and description from ctlUpdates. They drive the per-table
    ''' snapshot queries and supply the Description text written with each Changes row.
    ''' </summary>
    Private m_dtUpdates As DataTable
    ''' <summary>
    ''' Checked between machines and between audit elements. Once it is set, the current routine
    ''' jumps to its exit at the next check and keeps whatever rows were already written.
    ''' </summary>
    Private m_Abort As Boolean = False
    ''' <summary>
    ''' Primary key of the Asset row for the machine being loaded. Init and AddUpdateAsset reset it
    ''' to -1. Inserts require it to be above zero, and the post-processing steps skip when it is
    ''' negative.
    ''' </summary>
    Private m_AID As Integer
    ''' <summary>
    ''' Set by AddUpdateAsset when a new asset would go past the allowed total. Init does not reset
    ''' it, so once it is set, later loads on the same instance stop at their licence checks.
    ''' </summary>
    Private m_LicenceLimitReached As Boolean = False
    ''' <summary>
    ''' Filled from the Admin element's AssetType field, with "win32" turned into "Win32". It is
    ''' passed to AddUpdateAsset and used to pick which ctlAssetTableMap rows apply.
    ''' </summary>
    Private m_AssetType As String
    ''' <summary>
    ''' Filled from the Admin AssetID field by ProcessStringField. UpdateStatus stays silent while
    ''' it is empty, and SaveCapturedData uses it as the per-asset folder name.
    ''' </summary>
    Private m_AssetID As String
    ''' <summary>
    ''' m_Section and m_Item are the labels sent in StatChanged: the audit section being processed
    ''' and the table or step within it.
    ''' </summary>
    Private m_Section As String
    Private m_Item As String
    ''' <summary>
    ''' The progress pair sent by UpdateStatus. Each phase (hardware, software, security, snapshot,
    ''' change detection) sets its own maximum and resets the position.
    ''' </summary>
    Private m_MaxProgress As Integer
    Private m_Progress As Integer
    Private m_AssetCount As Integer
    Private m_InErrorCount As Integer
    ''' <summary>
    ''' Set by LoadINVFile only when the file name is unusable or the XML fails to parse. Database
    ''' problems leave it False.
    ''' </summary>
    Private m_BadFile As Boolean
    ''' <summary>
    ''' Init clears it at each HardwareAudit, and a SoftwareAudit containing a Win32FilesFound
    ''' element sets it. After a multi-machine load it reflects the last machine scanned.
    ''' </summary>
    Private m_FullFileAudit As Boolean
    ''' <summary>
    ''' Used only by LoadINVFile. Each processed machine is removed from the document and the .inv
    ''' file is rewritten without it.
    ''' </summary>
    Private m_ClearAssetAfterLoad As Boolean = False
    ''' <summary>
    ''' When set, an existing asset's Admin row is deleted and re-inserted, and its UserDefined
    ''' UDField columns are overwritten. When clear, those manually kept values are preserved.
    ''' </summary>
    Private m_OverRideManual As Boolean = False
    ''' <summary>
    ''' Set by AddUpdateAsset when no Asset row matched. LoadINVFile clears it before each machine.
    ''' AddDBRecord uses it to choose between the insert and update paths for Admin and UserDefined.
    ''' </summary>
    Private m_NewAsset As Boolean = False
    ''' <summary>
    ''' True when the Source element read "Agent32". ScanMachine then converts the machine to the
    ''' WMI layout before scanning it.
    ''' </summary>
    Private m_IsWin32Asset As Boolean = False
    ''' <summary>
    ''' Window that receives WM_TREE_REFRESH_REQUIRED after a load. IntPtr.Zero disables the
    ''' message.
    ''' </summary>
    Private m_hWnd As IntPtr

    ''' <summary>
    ''' Created on first use by CheckINVFile or LoadINVFile and reused for later expansions.
    ''' Recompression in LoadINVFile uses a separate codec instance.
    ''' </summary>
    Private m_LZW As LZW.Codec

    ''' <summary>
    ''' StatChanged carries the section, item and progress of the current asset. CountChanged
    ''' carries running loaded and in-error counts.
    ''' </summary>
    Public Event StatChanged As LoadAssetEventHandler
    Public Event CountChanged As LoadAssetCountHandler

    Public Property DocToLoad() As XmlDocument
        Get
            Return m_DocToLoad
        End Get
        Set(ByVal Value As XmlDocument)
            m_DocToLoad = Value
        End Set
    End Property
    Public Property InvToLoad() As String
        Get
            Return m_InvToLoad
        End Get
        Set(ByVal Value As String)
            m_InvToLoad = Value
        End Set
    End Property
    ''' <summary>
    ''' Setting this while a load runs stops it at the next check in the load loop or in
    ''' ScanMachine.
    ''' </summary>
    Public Property Abort() As Boolean
        Get
            Return m_Abort
        End Get
        Set(ByVal Value As Boolean)
            m_Abort = Value
        End Set
    End Property
    Public ReadOnly Property AssetID() As String
        Get
            Return m_AssetID
        End Get
    End Property
    Public ReadOnly Property FullFileAudit() As Boolean
        Get
            Return m_FullFileAudit
        End Get
    End Property
    Public ReadOnly Property AID() As Integer
        Get
            Return m_AID
        End Get
    End Property
    Public ReadOnly Property AssetCount() As Integer
        Get
            Return m_AssetCount
        End Get
    End Property
    Public ReadOnly Property InErrorCount() As Integer
        Get
            Return m_InErrorCount
        End Get
    End Property
    Public ReadOnly Property BadFile() As Boolean
        Get
            Return m_BadFile
        End Get
    End Property
    Public ReadOnly Property Result() As String
        Get
            Return m_Result
        End Get
    End Property
    ''' <summary>
    ''' Read only by LoadINVFile. Set it before the call so the .inv file is rewritten without the
    ''' machines that were processed.
    ''' </summary>
    Public Property ClearAssetAfterLoad() As Boolean
        Get
            Return m_ClearAssetAfterLoad
        End Get
        Set(ByVal Value As Boolean)
            m_ClearAssetAfterLoad = Value
        End Set
    End Property
    ''' <summary>
    ''' Controls whether an existing asset's Admin and UserDefined data from the audit replace what
    ''' is already stored. AddDBRecord reads it.
    ''' </summary>
    Public Property OverRideManual() As Boolean
        Get
            Return m_OverRideManual
        End Get
        Set(ByVal Value As Boolean)
            m_OverRideManual = Value
        End Set
    End Property
    Public ReadOnly Property NewAsset() As Boolean
        Get
            Return m_NewAsset
        End Get
    End Property
    ''' <summary>
    ''' Once true, the load routines stop before the next machine and report "License Limit
    ''' Reached".
    ''' </summary>
    Public ReadOnly Property LicenceLimitReached() As Boolean
        Get
            Return m_LicenceLimitReached
        End Get
    End Property

    ''' <summary>
    ''' Use with CheckINVFile or LoadINVFile. The path must end in .inv, and an hWnd of IntPtr.Zero
    ''' suppresses the tree refresh message.
    ''' </summary>
    Public Sub New(ByVal ac As LoadAssetComplete, ByRef InvFileToLoad As String, ByRef db As DBAccess, ByVal hWnd As IntPtr)
        MyBase.New()

        System.Diagnostics.Trace.WriteLine(cMyClass & "New")

        m_hWnd = hWnd
        m_CallBackMethod = ac
        m_InvToLoad = InvFileToLoad
        m_db = db

        Init()

    End Sub
    ''' <summary>
    ''' Use with LoadFromXMLDoc. The document must have a galnoFen root whose children are Header,
    ''' Source, Version and AuditMachine elements.
    ''' </summary>
    Public Sub New(ByVal ac As LoadAssetComplete, ByRef DocToLoad As XmlDocument, ByRef db As DBAccess, ByVal hWnd As IntPtr)
        MyBase.New()

        System.Diagnostics.Trace.WriteLine(cMyClass & "New")

        m_hWnd = hWnd
        m_CallBackMethod = ac
        m_DocToLoad = DocToLoad
        m_db = db

        Init()

    End Sub
    ''' <summary>
    ''' Resets the per-asset state. The constructors call it, and ScanMachine calls it at the start
    ''' of each HardwareAudit, so AssetID, AID and both DataSets describe only the machine in
    ''' progress. The counts, m_NewAsset and the licence flag are left as they are.
    ''' </summary>
    Private Sub Init()
        m_AID = -1
        m_AssetType = ""
        m_AssetID = ""
        m_Section = ""
        m_Item = ""
        m_MaxProgress = 100
        m_Progress = 1
        m_FullFileAudit = False
        m_dsCurrent = Nothing
        m_dsNew = Nothing
        m_dtUpdates = Nothing
    End Sub
    ''' <summary>
    ''' Raises CountChanged with the current loaded and in-error totals. A handler exception is
    ''' logged and does not stop the load.
    ''' </summary>
    Private Sub UpdateCount(ByVal Type As LoadAssetType)
        Dim lba As LoadAssetCountEventArgs
        Try
            lba = New LoadAssetCountEventArgs(Type, m_AssetCount, m_InErrorCount)
            RaiseEvent CountChanged(Me, lba)
        Catch ex As Exception
            LogError(cMyClass & "UpdateCount", ex, False)
        End Try
    End Sub
    ''' <summary>
    ''' StatChanged is raised only after the Admin AssetID has been read, so progress from before
    ''' that point is traced and not reported. Exceptions thrown by handlers are ignored, so the UI
    ''' cannot abort a load.
    ''' </summary>
    Private Sub UpdateStatus()
        Dim lba As LoadAssetEventArgs

        Try
            If m_AssetID.Length > 0 Then
                lba = New LoadAssetEventArgs(m_AssetType, m_AssetID, m_Section, m_Item, m_MaxProgress, m_Progress)
                RaiseEvent StatChanged(Me, lba)
            Else
                System.Diagnostics.Trace.WriteLine(cMyClass & "UpdateStatus AssetID Not set!")
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Loads m_DocToLoad into the database. It checks that a document, a database and licence room
    ''' exist, scans each machine, runs the post-processing steps, and then posts the refresh
    ''' message and calls the callback. On success m_Result stays empty.
    ''' </summary>
    Public Sub LoadFromXMLDoc()
        Dim RNode As XmlNode
        Dim RStatus As Boolean

        System.Diagnostics.Trace.WriteLine(cMyClass & "LoadFromXMLDoc")

        m_Result = ""
        m_AssetCount = 0
        m_InErrorCount = 0

        ' Raised once with both counts at zero so listeners clear their display before any machine
        ' is scanned.
        UpdateCount(LoadAssetType.FromXMLDoc)

        m_FullFileAudit = False
        m_IsWin32Asset = False

        Try
            If m_DocToLoad Is Nothing Then
                m_Result = "No document to load from"
                GoTo exit_here
            End If

            'check we have a database open and ready
            If m_db Is Nothing Then
                m_Result = "No database to load to"
                GoTo exit_here
            End If

            'check if we have a licence limit
            If LicenceLimitReached Then
                m_Result = "License Limit Reached"
                GoTo exit_here
            End If

            ' scan xml and update db
            For Each RNode In m_DocToLoad("galnoFen")
                Select Case RNode.Name

                    '<Header>
                    Case "Header"
                        ' The Win32 flag is cleared at each Header so that only a Source following
                        ' it can switch the conversion on for the machines after that pair.
                        m_IsWin32Asset = False
                        ScanHeader(m_DocToLoad, RNode)

                        '<Source>
                    Case "Source"
                        ScanSource(m_DocToLoad, RNode)

                        '<Version>
                    Case "Version"
                        ScanVersion(m_DocToLoad, RNode)

                        '<Machine/> Tag
                    Case "AuditMachine"
                        RStatus = ScanMachine(m_DocToLoad, RNode)

                        ' Abort jumps straight to the callback, so no refresh message is posted
                        ' and the machine being scanned is not counted.
                        If m_Abort Then
                            System.Diagnostics.Trace.WriteLine(cMyClass & "LoadFromXMLDoc Abort requested")
                            GoTo exit_here
                        End If

                        ' check if we have a licence limit
                        If m_LicenceLimitReached Then
                            GoTo exit_here
                        End If

                        ' ScanMachine returns False only when it catches an exception, so one
                        ' failing machine is counted as in error and the loop goes on with the
                        ' next.
                        If RStatus Then
                            m_AssetCount += 1
                        Else
                            m_InErrorCount += 1
                        End If
                        System.Diagnostics.Trace.WriteLine(cMyClass & "LoadFromXMLDoc Count " & m_AssetCount & " InError " & m_InErrorCount)
                        UpdateCount(LoadAssetType.FromXMLDoc)

                        'post processing of data
                        UpdateOperatingSystem()
                        UpdateDrivesSummary()
                        UpdateLoginsInformation()

                        UpdateChanges()

                        UpdateAssetTotal(m_db)

                        ' check if we have a licence limit
                        If LicenceLimitReached Then
                            GoTo load_complete
                        End If

                End Select
            Next

load_complete:
            ' Posted only after at least part of the loop has run, so a window that gave a handle
            ' is told the asset tree needs reloading.
            If Not m_hWnd.Equals(IntPtr.Zero) Then
                Call API.PostMessage(m_hWnd, WM_TREE_REFRESH_REQUIRED, 0, 0)
            End If

            If LicenceLimitReached Then
                m_Result = "License Limit Reached"
            End If

        Catch ex_oleDB As OleDb.OleDbException
            m_Result = ex_oleDB.Message

        Catch ex As Exception
            m_Result = ex.Message
            LogError(cMyClass & "LoadFromXMLDoc", ex, False)
        End Try

exit_here:
        System.Diagnostics.Trace.WriteLine(cMyClass & "LoadFromXMLDoc COMPLETE " & m_Result)
        If Not m_CallBackMethod Is Nothing Then
            m_CallBackMethod()
        End If
    End Sub

    ''' <summary>
    ''' Opens the .inv file, expands and cleans it like LoadINVFile, and counts its AuditMachine
    ''' elements without touching the database. It raises CountChanged for each machine so a caller
    ''' can preview the file size of a load.
    ''' </summary>
    Public Sub CheckINVFile()
        Dim RNode As XmlNode
        Dim sXML As String
        Dim UTF8Bytes() As Byte
        Dim i As Integer
        Dim writer As New System.Text.UTF8Encoding
        Dim inputStream() As Byte
        Dim fsInputStream As IO.FileStream
        Dim sr As IO.StreamReader
        Dim NewMemoryStream As IO.MemoryStream
        Dim ZippedStream As IO.MemoryStream

        System.Diagnostics.Trace.WriteLine(cMyClass & "CheckINVFile")

        m_Result = ""
        m_AssetCount = 0
        m_InErrorCount = 0

        UpdateCount(LoadAssetType.CheckINVFile)

        m_FullFileAudit = False

        Try

            'check we have a file to open
            If m_InvToLoad.Length = 0 Then
                m_Result = "No document to load from"
                GoTo exit_here
            End If

            ' The name check lower-cases first, so "PC.INV" passes. No database or licence check
            ' is needed because nothing is written.
            If Not m_InvToLoad.ToLower.EndsWith(".inv") Then
                m_Result = "name of document must end with '.inv'"
                GoTo exit_here
            End If

            fsInputStream = New IO.FileStream(m_InvToLoad, IO.FileMode.Open)
            ReDim inputStream(fsInputStream.Length)
            fsInputStream.Read(inputStream, 0, fsInputStream.Length)
            fsInputStream.Close()

            ZippedStream = New IO.MemoryStream(inputStream)
            ZippedStream.Seek(0, IO.SeekOrigin.Begin)

            ' Uncompress file contents
            If m_LZW Is Nothing Then
                m_LZW = New LZW.Codec
            End If
            ZippedStream = m_LZW.ExpandMemoryStream(ZippedStream)
            ZippedStream.Seek(0, IO.SeekOrigin.Begin)

            sr = New IO.StreamReader(ZippedStream)
            sXML = sr.ReadToEnd
            'remove invalid characters
            For i = 0 To 31
                If i <> CInt(Keys.Tab) And i <> CInt(Keys.LineFeed) And i <> 13 Then
                    sXML = sXML.Replace(ChrW(i), "")
                End If
            Next

            NewMemoryStream = New IO.MemoryStream
            'write to memory stream
            UTF8Bytes = writer.GetBytes(sXML)
            NewMemoryStream.Write(UTF8Bytes, 0, UTF8Bytes.Length)

            ' Debug only
            IO.File.WriteAllText(UserSettings.UserBase & "\invrawxml.xml", sXML)

            ' The cleaned text is parsed from the temporary file written just above under
            ' UserSettings.UserBase, and that file is deleted after a successful load.
            m_DocToLoad = New XmlDataDocument
            m_DocToLoad.Load(UserSettings.UserBase & "\invrawxml.xml")

            'Try to delete file
            IO.File.Delete(UserSettings.UserBase & "\invrawxml.xml")

            ' scan xml and update db
            For Each RNode In m_DocToLoad("galnoFen")
                Select Case RNode.Name

                    '<Header>
                    Case "Header"
                        m_IsWin32Asset = False
                        ScanHeader(m_DocToLoad, RNode)

                        '<Source>
                    Case "Source"
                        ScanSource(m_DocToLoad, RNode)

                        '<Version>
                    Case "Version"
                        ScanVersion(m_DocToLoad, RNode)

                    ' Machines are only counted here. ScanMachine is not called, so the in-error
                    ' count stays zero.
                    Case "AuditMachine"
                        m_AssetCount += 1
                        UpdateCount(LoadAssetType.CheckINVFile)

                End Select
            Next

        Catch ex As Exception
            ' Any exception, whether from file access, expansion, parsing or a missing galnoFen
            ' element, ends the check with its message in m_Result, and the callback still runs.
            m_Result = ex.Message
        End Try

exit_here:
        System.Diagnostics.Trace.WriteLine(cMyClass & "CheckINVFile COMPLETE " & m_Result)
        If Not m_CallBackMethod Is Nothing Then
            m_CallBackMethod()
        End If
    End Sub

    ''' <summary>
    ''' Full load of a compressed .inv file: validate the name, database and licence state, expand
    ''' and clean the XML, and scan each machine into the database with the same post-processing as
    ''' LoadFromXMLDoc. When ClearAssetAfterLoad is set and the run ends with an empty result, the
    ''' file is then rewritten without the processed machines.
    ''' </summary>
    Public Sub LoadINVFile()
        Dim RNode As XmlNode
        Dim ScanStatus As Boolean
        Dim sXML As String
        Dim UTF8Bytes() As Byte
        Dim i As Integer
        Dim writer As New System.Text.UTF8Encoding
        Dim inputStream() As Byte
        Dim fsInputStream As IO.FileStream
        Dim sr As IO.StreamReader
        Dim NewMemoryStream As IO.MemoryStream
        Dim ZippedStream As IO.MemoryStream
        Dim LZWCompressor As LZW.Codec

        System.Diagnostics.Trace.WriteLine(cMyClass & "LoadINVFile " & m_InvToLoad)

        m_Result = ""
        m_AssetCount = 0
        m_InErrorCount = 0
        ' AID is reset so that post-processing of the first machine cannot act on an asset left
        ' from a previous call.
        m_AID = -1

        UpdateCount(LoadAssetType.LoadInvFile)

        ' Only name problems and parse failures mark the file as bad, so a caller can tell a
        ' broken file from a database or licence problem.
        m_BadFile = False
        m_FullFileAudit = False

        Try

            'check we have a file to open
            If m_InvToLoad.Length = 0 Then
                m_Result = "No document to load from"
                m_BadFile = True
                GoTo exit_here
            End If

            If Not m_InvToLoad.ToLower.EndsWith(".inv") Then
                m_Result = "name of document must end with '.inv'"
                m_BadFile = True
                GoTo exit_here
            End If

            'check we have a database open and ready
            If m_db.IsDBOpen = False Then
                m_Result = "No database to load to"
                GoTo exit_here
            End If

            'check if we have a licence limit
            If LicenceLimitReached Then
                m_Result = "License Limit Reached"
                GoTo exit_here
            End If

            ' Load from file
            fsInputStream = New IO.FileStream(m_InvToLoad, IO.FileMode.Open)
            ReDim inputStream(fsInputStream.Length)
            fsInputStream.Read(inputStream, 0, fsInputStream.Length)
            fsInputStream.Close()

            ZippedStream = New IO.MemoryStream(inputStream)
            ZippedStream.Seek(0, IO.SeekOrigin.Begin)

            ' Uncompress file contents
            If m_LZW Is Nothing Then
                m_LZW = New LZW.Codec
            End If
            ZippedStream = m_LZW.ExpandMemoryStream(ZippedStream)
            ZippedStream.Seek(0, IO.SeekOrigin.Begin)

            sr = New IO.StreamReader(ZippedStream)
            sXML = sr.ReadToEnd
            'remove invalid characters
            For i = 0 To 31
                ' Same cleaning as in CheckINVFile: control characters other than tab, line feed
                ' and carriage return are removed before the XML is parsed.
                If i <> CInt(Keys.Tab) And i <> CInt(Keys.LineFeed) And i <> 13 Then
                    sXML = sXML.Replace(ChrW(i), "")
                End If
            Next

            NewMemoryStream = New IO.MemoryStream
            'write to memory stream
            UTF8Bytes = writer.GetBytes(sXML)
            NewMemoryStream.Write(UTF8Bytes, 0, UTF8Bytes.Length)

            ' Debug only
            IO.File.WriteAllText(UserSettings.UserBase & "\invrawxml.xml", sXML)

            ' Load from memory stream
            Try
                ' A parse failure marks the file as bad and is rethrown, so the outer handler
                ' still records the message in m_Result.
                m_DocToLoad = New XmlDataDocument
                m_DocToLoad.Load(UserSettings.UserBase & "\invrawxml.xml")

                'Try to delete file
                IO.File.Delete(UserSettings.UserBase & "\invrawxml.xml")

            Catch ex As Exception
                m_BadFile = True
                Throw
            End Try

            ' scan xml and update db; the loop walks a copy of the list, as /C removes each machine from the document
            For Each RNode In m_DocToLoad("galnoFen").ChildNodes.Cast(Of XmlNode)().ToList()
                Select Case RNode.Name

                    '<Header>
                    Case "Header"
                        m_IsWin32Asset = False
                        ScanHeader(m_DocToLoad, RNode)

                        '<Source>
                    Case "Source"
                        ScanSource(m_DocToLoad, RNode)

                        '<Version>
                    Case "Version"
                        ScanVersion(m_DocToLoad, RNode)

                        '<Machine/> Tag
                    Case "AuditMachine"
                        ' Cleared for each machine so that AddDBRecord's new or existing decision
                        ' reflects this machine's own Asset lookup rather than the previous one's.
                        m_NewAsset = False
                        ScanStatus = ScanMachine(m_DocToLoad, RNode)

                        If m_Abort Then
                            System.Diagnostics.Trace.WriteLine(cMyClass & "LoadINVFile Abort requested")
                            GoTo exit_here
                        End If

                        ' check if we have a licence limit
                        If m_LicenceLimitReached Then
                            GoTo exit_here
                        End If

                        If ScanStatus Then
                            m_AssetCount += 1
                        Else
                            m_InErrorCount += 1
                        End If
                        System.Diagnostics.Trace.WriteLine(cMyClass & "LoadINVFile Count " & m_AssetCount & " Skipped " & m_InErrorCount)

                        ' Removed whether the scan counted as loaded or in error. Removing it from
                        ' the live document is safe because the loop walks a copied list.
                        If m_ClearAssetAfterLoad Then
                            RNode.ParentNode.RemoveChild(RNode)
                        End If

                        UpdateCount(LoadAssetType.LoadInvFile)

                        'post processing of data
                        UpdateOperatingSystem()
                        UpdateDrivesSummary()
                        UpdateLoginsInformation()

                        UpdateChanges()
                        UpdateAssetTotal(m_db)

                        ' check if we have a licence limit
                        If LicenceLimitReached Then
                            GoTo load_complete
                        End If

                End Select
            Next

' Reached when the loop finishes or the licence limit is hit after a machine is fully processed.
' The refresh message is posted before the result text is set.
load_complete:
            If Not m_hWnd.Equals(IntPtr.Zero) Then
                Call API.PostMessage(m_hWnd, WM_TREE_REFRESH_REQUIRED, 0, 0)
            End If

            If LicenceLimitReached Then
                m_Result = "License Limit Reached"
            End If

        Catch ex As Exception
            m_Result = ex.Message
        Finally
        End Try

exit_here:
        'remove hardware inventory XML data if told to
        Try
            ' The file is rewritten only when no message was recorded. That includes an abort: the
            ' machines already processed have been removed, so the rewritten file holds only the
            ' ones still to load.
            If m_Result.Length = 0 Then
                If m_ClearAssetAfterLoad Then
                    NewMemoryStream = New IO.MemoryStream
                    ' The remaining document is serialised to memory, the original .inv is
                    ' deleted, and the content is compressed with a fresh codec and written back
                    ' under the same path.
                    m_DocToLoad.Save(NewMemoryStream)
                    NewMemoryStream.Seek(0, IO.SeekOrigin.Begin)

                    IO.File.Delete(m_InvToLoad)

                    ' re-compress file contents
                    LZWCompressor = New LZW.Codec
                    NewMemoryStream = LZWCompressor.CompressMemoryStream(NewMemoryStream)
                    NewMemoryStream.Seek(0, IO.SeekOrigin.Begin)

                    IO.File.WriteAllBytes(m_InvToLoad, NewMemoryStream.ToArray)
                End If
            End If

        Catch ex As Exception
            ' A failure while rewriting replaces the empty result with its message, so the caller
            ' sees that the load succeeded but the file may not have been rewritten.
            m_Result = ex.Message
        End Try

        System.Diagnostics.Trace.WriteLine(cMyClass & "LoadINVFile COMPLETE " & m_Result)
        If Not m_CallBackMethod Is Nothing Then
            m_CallBackMethod()
        End If

    End Sub


    ''' <summary>
    ''' Walks the Header children without reading them. It returns the default False, and no caller
    ''' uses the result.
    ''' </summary>
    Private Function ScanHeader(ByRef XMLDoc As XmlDocument, ByRef Node As XmlNode) As Boolean
        Dim nl As XmlNodeList
        Dim i As Integer

        System.Diagnostics.Trace.WriteLine(cMyClass & "ScanHeader")

        nl = Node.ChildNodes
        ' nothing to do here !
        For i = 0 To nl.Count - 1
        Next

    End Function
    ''' <summary>
    ''' Sets the Win32 flag when the Source text is exactly "Agent32". The flag stays set until the
    ''' next Header, so every machine after this Source is converted.
    ''' </summary>
    Private Function ScanSource(ByRef XMLDoc As XmlDocument, ByRef Node As XmlNode) As Boolean

        System.Diagnostics.Trace.WriteLine(cMyClass & "ScanSource " & Node.Name & " -> " & Node.InnerText)

        If Node.Name = "Source" Then
            If Node.InnerText = "Agent32" Then
                m_IsWin32Asset = True
            End If
        End If

    End Function
    ''' <summary>
    ''' Only traces the version text. The document's version has no effect on loading.
    ''' </summary>
    Private Function ScanVersion(ByRef XMLDoc As XmlDocument, ByRef Node As XmlNode) As Boolean
        System.Diagnostics.Trace.WriteLine(cMyClass & "ScanVersion " & Node.Name & " -> " & Node.InnerText)
        ' nothing to do here !
    End Function

    ''' <summary>
    ''' Sets the Admin row's primary and secondary login from the two user names that appear most
    ''' often in Win32_Logins within the configured number of days. It runs only when the
    ''' UpdatePrimaryLogin option is on. Errors are logged and do not stop the load.
    ''' </summary>
    Private Sub UpdateLoginsInformation()
        Dim sql As String
        Dim dt As DataTable
        Dim rec As DataRow
        Dim iDays As Integer
        Dim dtSearchDate As Date
        Dim PlogName As String, PName As String
        Dim SlogName As String, SName As String

        Try
            If m_AID < 0 Then
                System.Diagnostics.Trace.WriteLine(cMyClass & "UpdateLoginsInformation Err AID = " & m_AID)
                Exit Sub
            End If

            ' get Rule if any 
            If UserSettings.Option_UpdatePrimaryLogin = False Then
                Exit Sub
            End If

            ' With Option_UpdatePrimaryForLast set to 30, only profiles dated on or after thirty
            ' days before now are counted.
            iDays = UserSettings.Option_UpdatePrimaryForLast
            dtSearchDate = Date.Now
            dtSearchDate = dtSearchDate.AddDays(iDays * -1)

            ' Groups by user name and full name and sorts by occurrence count descending, so row 0
            ' is the most frequent login. The order of tied counts depends on the database.
            sql = "SELECT COUNT(LoginsUserName), LoginsUserName, LoginsFullName FROM Win32_Logins" & _
                " WHERE AID = " & m_AID & _
                " AND ProfileDateTime >= " & SQLDateFormat(m_db, dtSearchDate) & _
                " GROUP BY LoginsUserName, LoginsFullName" & _
                " ORDER BY Count(LoginsUserName) DESC"

            System.Diagnostics.Trace.WriteLine(cMyClass & "UpdateLoginsInformation '" & sql & "'")
            dt = New DataTable
            m_db.FillDataTable(sql, dt)

            PlogName = ""
            PName = ""
            SlogName = ""
            SName = ""

            ' With one result row the secondary fields stay blank. With no rows all four are
            ' blank, so the update also clears any earlier primary and secondary values.
            If dt.Rows.Count > 0 Then
                rec = dt.Rows.Item(0)
                If rec.IsNull(1) Then
                Else
                    PlogName = rec.Item(1)
                End If
                If rec.IsNull(2) Then
                Else
                    PName = rec.Item(2)
                End If
            End If

            If dt.Rows.Count > 1 Then
                rec = dt.Rows.Item(1)
                If rec.IsNull(1) Then
                Else
                    SlogName = rec.Item(1)
                End If
                If rec.IsNull(2) Then
                Else
                    SName = rec.Item(2)
                End If
            End If

            ' Values are quoted with single quotes doubled, so a full name containing an
            ' apostrophe, such as O'Neil, is stored as written.
            sql = "UPDATE Admin SET PrimaryLogin = '" & PlogName.Replace("'", "''") & "'" & _
                ",PrimaryFullName = '" & PName.Replace("'", "''") & "'" & _
                ",SecondaryLogin = '" & SlogName.Replace("'", "''") & "'" & _
                ",SecondaryFullName = '" & SName.Replace("'", "''") & "'" & _
                " WHERE AID = " & m_AID
            m_db.ExecuteNonQuery(sql)

        Catch ex As Exception
            LogError(cMyClass & "UpdateLoginsInformation", ex, False)
        End Try

    End Sub
    ''' <summary>
    ''' Rewrites the short captions of older systems for this asset into their longer "Microsoft
    ''' Windows" forms, so reports group the same system under one name. Rows with other captions
    ''' are left alone.
    ''' </summary>
    Private Sub UpdateOperatingSystem()

        ' Standardize Operating system names
        Try
            If m_AID < 0 Then
                System.Diagnostics.Trace.WriteLine(cMyClass & "UpdateOperatingSystem Err AID = " & m_AID)
                Exit Sub
            End If

            m_db.ExecuteNonQuery("UPDATE Win32_OperatingSystem SET Caption = 'Microsoft Windows 95' WHERE AID = " & m_AID & " AND Caption = 'Windows 95'")
            m_db.ExecuteNonQuery("UPDATE Win32_OperatingSystem SET Caption = 'Microsoft Windows 98' WHERE AID = " & m_AID & " AND Caption = 'Windows 98'")
            ' Windows NT rows are split by ProductType. NT rows with any ProductType other than
            ' the two listed keep the plain caption.
            m_db.ExecuteNonQuery("UPDATE Win32_OperatingSystem SET Caption = 'Microsoft Windows NT Server' WHERE AID = " & m_AID & " AND Caption = 'Windows NT' AND ProductType = 'Server'")
            m_db.ExecuteNonQuery("UPDATE Win32_OperatingSystem SET Caption = 'Microsoft Windows NT Workstation' WHERE AID = " & m_AID & " AND Caption = 'Windows NT' AND ProductType = 'Workstation/Professional'")

        Catch ex As Exception
            LogError(cMyClass & "UpdateOperatingSystem", ex, False)
        End Try

    End Sub
    ''' <summary>
    ''' Builds the one Win32DrivesSummary row for the asset: counts of CD-ROM, floppy, disk and tape
    ''' drives plus free and total space in megabytes, summed over the Win32_LogicalDisk rows whose
    ''' DriveType is '3'. It also feeds these values into m_dsNew so they take part in change
    ''' detection.
    ''' </summary>
    Private Sub UpdateDrivesSummary()
        Dim DrivesSummarySql As String
        Dim DrivesSummaryCount As Integer
        Dim CDROMCount As Integer
        Dim FloppyCount As Integer
        Dim HardDriveCount As Integer
        Dim TapeCount As Integer
        Dim TotalSpace As Long = 0
        Dim AvailableSpace As Long = 0
        Dim rec As DataRow
        Dim dt As DataTable
        Dim Size As Long
        Dim Names As ArrayList
        Dim NewValues As ArrayList

        Try

            If m_AID < 0 Then
                System.Diagnostics.Trace.WriteLine(cMyClass & "UpdateDrivesSummary Err AID = " & m_AID)
                Exit Sub
            End If

            ' Standarized Drive Summary
            DrivesSummarySql = "SELECT COUNT(*) FROM Win32DrivesSummary WHERE AID = " & m_AID
            ' If a summary already exists for this AID the method returns without inserting, so a
            ' second call for the same asset adds nothing.
            DrivesSummaryCount = m_db.ExecuteScalar(DrivesSummarySql)
            If DrivesSummaryCount <> 0 Then
                ' should not happen but !!
                System.Diagnostics.Trace.WriteLine(cMyClass & "UpdateDrivesSummary Err or already entry ?")
                Exit Sub
            End If

            ' Get number of CDROMS
            DrivesSummarySql = "SELECT COUNT(*) FROM Win32_CDROMDrive WHERE AID = " & m_AID
            CDROMCount = m_db.ExecuteScalar(DrivesSummarySql)

            ' Get number of Floppy
            DrivesSummarySql = "SELECT COUNT(*) FROM Win32_FloppyDrive WHERE AID = " & m_AID
            FloppyCount = m_db.ExecuteScalar(DrivesSummarySql)

            ' Get number of normal Drives
            DrivesSummarySql = "SELECT COUNT(*) FROM Win32_DiskDrive WHERE AID = " & m_AID
            HardDriveCount = m_db.ExecuteScalar(DrivesSummarySql)

            ' Get number of Tape Drives
            DrivesSummarySql = "SELECT COUNT(*) FROM Win32_TapeDrive WHERE AID = " & m_AID
            TapeCount = m_db.ExecuteScalar(DrivesSummarySql)

            ' Space is summed only over logical disks whose DriveType is '3'. Those sums become
            ' the fixed-drive totals.
            DrivesSummarySql = "SELECT [FreeSpace], [Size] FROM Win32_LogicalDisk" & _
                " WHERE DriveType = '3'" & _
                " AND AID = " & m_AID
            dt = New DataTable
            m_db.FillDataTable(DrivesSummarySql, dt)

            For Each rec In dt.Rows
                If rec.IsNull(0) Then
                    Size = 0
                Else
                    Size = CLng(rec.Item(0))
                End If
                ' Bytes are converted to megabytes by two divisions. The Double result is rounded
                ' into the Long, so 10737418240 bytes becomes 10240, and a null value counts as 0.
                Size = Size / 1024 / 1024
                AvailableSpace += Size

                If rec.IsNull(1) Then
                    Size = 0
                Else
                    Size = CLng(rec.Item(1))
                End If
                Size = Size / 1024 / 1024
                TotalSpace += Size
            Next

        Catch ex As Exception
            LogError(cMyClass & "UpdateDrivesSummary", ex, False)
        End Try

        ' This block runs even if the gathering block above failed. Any count not yet read is then
        ' inserted as zero.
        Try
            ' save to database
            DrivesSummarySql = "INSERT INTO Win32DrivesSummary (AID, Win32FixedDriveTotalSpace,Win32FixedDriveAvailableSpace,Win32CDRoms,Win32Floppy,Win32Hard,Win32Tapes) VALUES (" & _
                m_AID & "," & TotalSpace & "," & AvailableSpace & "," & CDROMCount & "," & FloppyCount & "," & HardDriveCount & "," & TapeCount & ")"
            m_db.ExecuteNonQuery(DrivesSummarySql)

            ' Names and values are kept in matching order, because CollectNewAssetValues pairs
            ' them by index.
            Names = New ArrayList
            NewValues = New ArrayList
            Names.Add("Win32FixedDriveTotalSpace")
            Names.Add("Win32FixedDriveAvailableSpace")
            Names.Add("Win32CDRoms")
            Names.Add("Win32Floppy")
            Names.Add("Win32Hard")
            Names.Add("Win32Tapes")

            NewValues.Add(TotalSpace)
            NewValues.Add(AvailableSpace)
            NewValues.Add(CDROMCount)
            NewValues.Add(FloppyCount)
            NewValues.Add(HardDriveCount)
            NewValues.Add(TapeCount)

            CollectNewAssetValues("Win32DrivesSummary", Names, NewValues)
        Catch ex As Exception
            LogError(cMyClass & "UpdateDrivesSummary", ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' For each element matching SourceName, empties every child whose name is not in the
    ''' comma-separated FieldList, matching without regard to case. It returns True once all matches
    ''' are processed and False if an exception was logged.
    ''' </summary>
    Private Function DeleteFieldsAllBut(ByRef rootNode As XmlNode, ByRef SourceName As String, ByRef FieldList As String) As Boolean
        Dim nl As XmlNodeList
        Dim C As XmlNode
        Dim N As XmlNode
        Dim fl() As String
        Dim i As String
        Dim DoDeletion As Boolean

        Try

            DeleteFieldsAllBut = False

            fl = FieldList.Split(",")
            nl = rootNode.SelectNodes(SourceName)

            For Each C In nl
                For Each N In C
                    System.Diagnostics.Trace.WriteLine(cMyClass & "DeleteFieldsAllBut Node " & N.Name)

                    DoDeletion = True
                    For Each i In fl
                        If N.Name.ToUpper = i.ToUpper Then
                            DoDeletion = False
                            Exit For
                        End If
                    Next
                    If DoDeletion Then
                        ' RemoveAll clears the child's content and attributes, but the empty
                        ' element stays in place under its parent.
                        N.RemoveAll()
                    End If
                Next
            Next

            DeleteFieldsAllBut = True

        Catch ex As Exception
            LogError(cMyClass & "DeleteFieldsAllBut", ex, False)

        End Try
    End Function
    ' Delete node
    Private Function DeleteNode(ByRef rootNode As XmlNode, ByRef SourceName As String) As Boolean
        Dim c As XmlNode
        Dim nl As XmlNodeList

        ' Removes every element named SourceName directly under rootNode. It returns False when
        ' none exist or when an exception is logged.
        DeleteNode = False
        Try
            ' A bare name in SelectNodes matches only direct children, which is why RemoveChild on
            ' rootNode is valid for each match.
            nl = rootNode.SelectNodes(SourceName)
            If nl.Count = 0 Then
                System.Diagnostics.Trace.WriteLine(cMyClass & "DeleteNode Failed to find '" & SourceName & "' to remove", "V")
                GoTo exit_here
            End If

            System.Diagnostics.Trace.WriteLine(cMyClass & "DeleteNode " & SourceName & " " & nl.Count & " & nodes to remove")
            For Each c In nl
                rootNode.RemoveChild(c)
            Next

            DeleteNode = True
exit_here:
        Catch ex As Exception
            LogError(cMyClass & "DeleteNode", ex, False)

        End Try

    End Function

    '
    ' The following code is simply to translate Win 32 XML name 
    '   To - WMI (TITAN) XML style names
    '   
    Private Function TransformWin32ComputerSystemNode(ByRef XMLDoc As XmlDocument, ByRef RootNode As XmlNode) As Boolean
        Dim DestSingle As String
        Dim Dest() As String
        Dim NewSingle As String
        Dim NewList As String
        Dim SourceName As String
        Dim SourceArray() As String
        Dim SourceNL As XmlNodeList
        Dim DestNL As XmlNodeList
        Dim CNode As XmlNode
        Dim DestNode As XmlNode = Nothing
        Dim NewNode As XmlNode
        Dim NewNodeAttr As XmlNode
        Dim Suffix As String
        Dim found As Boolean = False
        Dim i As Integer
        Dim Z As Integer
        Dim aC As XmlNode

        ' Copies the listed fields of each Win32ComputerSystem element into a Win32_ComputerSystem
        ' element with PC_ prefixed names. DomainRole is converted to text through
        ' Win32ComputerSystem.DomainRoleTypeString. Unlike TransformNode, the target may already
        ' exist from earlier transforms, and the fields are appended to it.
        SourceName = "Win32ComputerSystem"

        ' Fields to tranform from
        Suffix = "Description,Manufacturer,Model,Domain,DomainRole,Name,TotalPhysicalMemory,UserName,NumberOfProcessors,PrimaryOwnerName"

        ' Table to transform to
        NewSingle = "Win32_ComputerSystem"

        ' Fields to transform to
        NewList = "PC_Description,PC_Manufacturer,PC_Model,PC_Domain,PC_DomainRole,PC_Name,PC_TotalPhysicalMemory,PC_UserName,PC_NumberOfProcessors,PC_PrimaryOwnerName"

        Dim CSys As New Win32ComputerSystem

        Try

            ' check if we have a destination table already
            '
            DestNL = RootNode.SelectNodes(NewSingle)
            ' Exactly one existing target element is reused, so fields from several sources merge
            ' into one computer-system record. With two or more existing targets, a new element is
            ' created.
            If DestNL.Count > 0 Then
                System.Diagnostics.Trace.WriteLine(cMyClass & "TransformWin32ComputerSystemNod Transform to '" & NewSingle & "' elements already exists !", "V")
                If DestNL.Count = 1 Then
                    DestNode = DestNL.Item(0)
                End If
                DestNL = Nothing
            End If

            ' find source table
            '
            SourceNL = RootNode.SelectNodes(SourceName)
            ' Without a source element the function returns False and the document is left
            ' unchanged.
            If SourceNL.Count = 0 Then
                System.Diagnostics.Trace.WriteLine(cMyClass & "TransformWin32ComputerSystemNod NO element(s) to transform '" & SourceName & "'", "V")
                Exit Function
            End If

            SourceArray = Suffix.Split(",")
            Dest = NewList.Split(",")

            ' Z numbers the source elements from 1 and becomes the id attribute of each new target
            ' element. An element that is reused keeps its own attributes.
            Z = 1
            For Each CNode In SourceNL

                i = 0
                ' i advances in step with the source field list, so Dest(i) is the target name at
                ' the same position. Every child with a matching name is copied, so a field that
                ' repeats is copied once per occurrence.
                For Each DestSingle In SourceArray
                    For Each aC In CNode.ChildNodes
                        If DestSingle = aC.Name Then

                            ' check if we have a Destination node
                            If DestNode Is Nothing Then
                                DestNode = XMLDoc.CreateNode(Xml.XmlNodeType.Element, NewSingle, "")
                                NewNodeAttr = XMLDoc.CreateNode(Xml.XmlNodeType.Attribute, "id", "")
                                NewNodeAttr.Value = Z.ToString
                                DestNode.Attributes.Append(NewNodeAttr)
                                RootNode.AppendChild(DestNode)
                            End If

                            NewNode = XMLDoc.CreateNode(Xml.XmlNodeType.Element, Dest(i), "")
                            Select Case Dest(i)
                                Case "PC_DomainRole"
                                    NewNode.InnerText = CSys.DomainRoleTypeString(aC.InnerText)

                                Case Else
                                    NewNode.InnerText = aC.InnerText
                            End Select

                            DestNode.AppendChild(NewNode)
                        End If
                    Next
                    i += 1
                Next

                ' After the first source element, each later one gets a freshly created target
                ' element rather than merging into the reused one.
                DestNode = Nothing
                Z += 1
            Next

            found = True

        Catch ex As Exception
            LogError(cMyClass & "TransformWin32ComputerSystemNod", ex, False)
        End Try

        Return found
    End Function
    ''' <summary>
    ''' Copies slot caption, designation, connector type and usage from each Win32SystemSlot element
    ''' into a Win32_SystemSlot element with the same field names. Connector type and usage are
    ''' converted to text through the Win32SystemSlot helper, and the structure and reuse rules
    ''' follow the computer-system transform.
    ''' </summary>
    Private Function TransformWin32SystemSlotNode(ByRef XMLDoc As XmlDocument, ByRef RootNode As XmlNode) As Boolean
        Dim DestSingle As String
        Dim Dest() As String
        Dim NewSingle As String
        Dim NewList As String
        Dim SourceName As String
        Dim SourceArray() As String
        Dim SourceNL As XmlNodeList
        Dim DestNL As XmlNodeList
        Dim CNode As XmlNode
        Dim DestNode As XmlNode = Nothing
        Dim NewNode As XmlNode
        Dim NewNodeAttr As XmlNode
        Dim Suffix As String
        Dim found As Boolean = False
        Dim i As Integer
        Dim Z As Integer
        Dim uC As XmlNode

        SourceName = "Win32SystemSlot"

        ' Fields to tranform from
        Suffix = "Caption,SlotDesignation,ConnectorType,CurrentUsage"

        ' Table to transform to
        NewSingle = "Win32_SystemSlot"

        ' Fields to transform to
        NewList = "Caption,SlotDesignation,ConnectorType,CurrentUsage"

        Dim wDef As New Win32SystemSlot

        Try

            ' check if we have a destination table already
            '
            DestNL = RootNode.SelectNodes(NewSingle)
            If DestNL.Count > 0 Then
                System.Diagnostics.Trace.WriteLine(cMyClass & "TransformWin32SystemSlotNode Transform to '" & NewSingle & "' elements already exists !", "V")
                If DestNL.Count = 1 Then
                    DestNode = DestNL.Item(0)
                End If
                DestNL = Nothing
            End If

            ' find source table
            '
            SourceNL = RootNode.SelectNodes(SourceName)
            If SourceNL.Count = 0 Then
                System.Diagnostics.Trace.WriteLine(cMyClass & "TransformWin32SystemSlotNode NO element(s) to transform '" & SourceName & "'", "V")
                Exit Function
            End If

            SourceArray = Suffix.Split(",")
            Dest = NewList.Split(",")

            Z = 1
            For Each CNode In SourceNL
                i = 0
                For Each DestSingle In SourceArray
                    For Each uC In CNode.ChildNodes
                        If DestSingle = uC.Name Then

                            ' check if we have a Destination node
                            If DestNode Is Nothing Then
                                DestNode = XMLDoc.CreateNode(Xml.XmlNodeType.Element, NewSingle, "")
                                NewNodeAttr = XMLDoc.CreateNode(Xml.XmlNodeType.Attribute, "id", "")
                                NewNodeAttr.Value = Z.ToString
                                DestNode.Attributes.Append(NewNodeAttr)
                                RootNode.AppendChild(DestNode)
                            End If

                            NewNode = XMLDoc.CreateNode(Xml.XmlNodeType.Element, Dest(i), "")
                            Select Case Dest(i)
                                ' Only these two fields are converted. The others are copied as
                                ' the original text.
                                Case "ConnectorType"
                                    NewNode.InnerText = wDef.ConnectorTypeString(uC.InnerText)

                                Case "CurrentUsage"
                                    NewNode.InnerText = wDef.CurrentUsageString(uC.InnerText)

                                Case Else
                                    NewNode.InnerText = uC.InnerText
                            End Select

                            DestNode.AppendChild(NewNode)
                        End If
                    Next
                    i += 1
                Next

                DestNode = Nothing
                Z += 1
            Next

            found = True

        Catch ex As Exception
            LogError(cMyClass & "TransformWin32SystemSlotNode", ex, False)
        End Try

        Return found
    End Function
    ''' <summary>
    ''' Generic field-renaming copy. For each SourceName element under RootNode, the first child
    ''' matching each name in SourceList is copied into a DestinationName element under the name at
    ''' the same position in DestinationList. Both lists must have the same number of entries. The
    ''' target is created on the first matching field, so a source with none of the fields produces
    ''' no element.
    ''' </summary>
    Private Function TransformNode(ByRef XMLDoc As XmlDocument, _
        ByRef RootNode As XmlNode, _
        ByRef SourceName As String, ByRef SourceList As String, _
        ByRef DestinationName As String, ByRef DestinationList As String) As Boolean
        Dim SourceDataArray() As String
        Dim DestinationArray() As String
        Dim DestCategory As XmlNode = Nothing
        Dim DestNL As XmlNodeList
        Dim SourceNL As XmlNodeList
        Dim Node As XmlNode
        Dim Name As XmlNode
        Dim i As Integer
        Dim Z As Integer
        Dim FoundSource As Boolean
        Dim DestNode As XmlNode
        Dim DestNewNodeAttr As XmlNode
        Dim DestSingle As String

        TransformNode = False
        Try
            ' check if we have a destination table already
            '
            DestNL = RootNode.SelectNodes(DestinationName)
            ' Example: CPUInfo first creates a Win32_ComputerSystem holding PC_NumberOfProcessors.
            ' The Win32NetInformation call then finds exactly one and appends PC_Name to the same
            ' element.
            If DestNL.Count > 0 Then
                System.Diagnostics.Trace.WriteLine(cMyClass & "TransformNode Transform to '" & DestinationName & "' elements already exists !", "V")
                If DestNL.Count = 1 Then
                    DestCategory = DestNL.Item(0)
                End If
                DestNL = Nothing
            End If

            ' find source nodes
            '
            SourceNL = RootNode.SelectNodes(SourceName)
            If SourceNL.Count = 0 Then
                System.Diagnostics.Trace.WriteLine(cMyClass & "TransformNode NO element(s) to transform '" & SourceName & "'", "V")
                Exit Function
            End If

            SourceDataArray = SourceList.Split(",")
            DestinationArray = DestinationList.Split(",")

            Z = 1
            For Each Node In SourceNL
                i = 0

                For Each DestSingle In SourceDataArray

                    FoundSource = False
                    ' Only the first child with a matching name is copied, after which the search
                    ' stops. This differs from the two dedicated transforms.
                    For Each Name In Node.ChildNodes
                        If DestSingle = Name.Name Then

                            ' check if we have any Titan Computer System nodes
                            If DestCategory Is Nothing Then
                                DestCategory = XMLDoc.CreateNode(Xml.XmlNodeType.Element, DestinationName, "")
                                DestNewNodeAttr = XMLDoc.CreateNode(Xml.XmlNodeType.Attribute, "id", "")
                                DestNewNodeAttr.Value = Z.ToString
                                DestCategory.Attributes.Append(DestNewNodeAttr)
                                RootNode.AppendChild(DestCategory)

                            End If

                            ' create XML Node containing the data
                            DestNode = XMLDoc.CreateNode(Xml.XmlNodeType.Element, DestinationArray(i), "")
                            DestNode.InnerText = Name.InnerText
                            DestCategory.AppendChild(DestNode)
                            FoundSource = True
                            Exit For
                        End If
                    Next

                    ' A missing source field is only traced. The target simply lacks that child,
                    ' and the other fields are still copied.
                    If FoundSource = False Then
                        System.Diagnostics.Trace.WriteLine(cMyClass & "TransformNode Failed to find element '" & DestSingle & "'")
                    End If

                    i += 1
                Next

                ' Z still increases for a source element that produced no target, so ids follow
                ' the source positions.
                DestCategory = Nothing
                Z += 1
            Next

            TransformNode = True

        Catch ex As Exception
            LogError(cMyClass & "TransformNode", ex, False)
        End Try

    End Function

    ''' <summary>
    ''' Rewrites a Win32-agent machine element in place into the WMI-style element and field names
    ''' the database tables use. It needs HardwareAudit, SoftwareAudit and SecurityAudit children,
    ''' and without all three it changes nothing. It returns True after the transforms and deletions
    ''' complete without a logged exception.
    ''' </summary>
    Private Function ConvertToWMISchema(ByRef XMLDoc As XmlDocument, ByRef RootNode As XmlNode) As Boolean
        Dim hwAudit As XmlNode
        Dim Node As XmlNode
        Dim swAudit As XmlNode = Nothing
        Dim SecAudit As XmlNode = Nothing

        ConvertToWMISchema = False
        System.Diagnostics.Trace.WriteLine(cMyClass & "ConvertToWMISchema")

        Try
            ' get hardware and software audits
            hwAudit = Nothing
            For Each Node In RootNode.ChildNodes
                System.Diagnostics.Trace.WriteLine(cMyClass & "ConvertToWMISchema Node '" & Node.Name)

                Select Case Node.Name
                    Case "HardwareAudit"
                        hwAudit = Node

                    Case "SoftwareAudit"
                        swAudit = Node
                    Case "SecurityAudit"
                        SecAudit = Node

                End Select
            Next

            ' All three audit sections must be present, even though the software section is not
            ' transformed here.
            If hwAudit Is Nothing Or swAudit Is Nothing Or SecAudit Is Nothing Then
                System.Diagnostics.Trace.WriteLine(cMyClass & "ConvertToWMISchema failed to file HardwareAudit / SoftwareAudit / Security nodes -> exit")
                GoTo exit_here
            End If

            ' WMI tables to copy from Win32 tables
            '
            '
            TransformNode(XMLDoc, hwAudit, "CPUInfo", "NumCPU", "Win32_ComputerSystem", "PC_NumberOfProcessors")
            ' Several calls target the same table. Win32NetInformation adds PC_Name into the
            ' Win32_ComputerSystem element that CPUInfo just created, because exactly one now
            ' exists.
            TransformNode(XMLDoc, hwAudit, "Win32NetInformation", "Win32NetHostComputer", "Win32_ComputerSystem", "PC_Name")
            TransformNode(XMLDoc, hwAudit, "CPUInfo", "Speed,Class,Vendor", "Win32_Processor", "CurrentClockSpeed,Version,Manufacturer")
            TransformNode(XMLDoc, hwAudit, "Win32BiosInformation", "Win32BiosDate,Win32BiosVendor,Win32BiosVersion", "Win32_BIOS", "ReleaseDate,Manufacturer,Version")
            TransformNode(XMLDoc, hwAudit, "Win32DeviceDrivers", "Win32DevDescription,Win32DevDriver", "Win32_SystemDriver", "Description,PathName")
            TransformNode(XMLDoc, hwAudit, "Win32IOPort", "Win32IOBaud,Win32IODataBits,Win32IOParity,Win32IODesc", "Win32_SerialPortConfiguration", "BaudRate,BitsPerByte,Parity,Description")
            TransformNode(XMLDoc, hwAudit, "Win32LogicDrive", "Win32LogDriveLetter,Win32LogDriver,Win32LogFreeSpace,Win32LogTotalSpace,Win32LogVolume", "Win32_LogicalDisk", "DeviceID,FileSystem,FreeSpace,Size,VolumeName")

            ' This creates the single Win32_OperatingSystem element. The later Win32OS call
            ' appends build, service pack, caption, product type and serial number into it.
            TransformNode(XMLDoc, hwAudit, "Win32Memory", "Win32PageFileMemoryAvailable,Win32PhysicalMemoryAvailable", "Win32_OperatingSystem", "FreeSpaceInPagingFiles,FreePhysicalMemory")
            TransformNode(XMLDoc, hwAudit, "Win32Memory", "Win32PageFileMemoryTotal,Win32PhysicalMemoryTotal,Win32VirtualMemoryAvailable", "Win32_LogicalMemoryConfiguration", "TotalPageFileSpace,TotalPhysicalMemory,AvailableVirtualMemory")
            TransformNode(XMLDoc, hwAudit, "Win32Modem", "Win32ModemMFG,Win32ModemModel", "Win32_POTSModem", "Caption,Model")
            TransformNode(XMLDoc, hwAudit, "Win32Mouse", "Win32MouseDescription,Win32MouseManufacturer", "Win32_PointingDevice", "Name,Manufacturer")
            TransformNode(XMLDoc, hwAudit, "Win32NetConnect", "Type,Win32NetConnectDescription", "Win32_NetworkConnection", "ResourceType,Name")
            TransformNode(XMLDoc, hwAudit, "Win32OS", "BuildNo,CSDVersion,PlatformName,ProductType,SerialNumber", "Win32_OperatingSystem", "BuildNumber,CSDVersion,Caption,ProductType,SerialNumber")
            TransformNode(XMLDoc, hwAudit, "Win32PhysDrive", "Win32PhysMakeModel,Win32PhysTotalSpace,Win32PhysType", "Win32_DiskDrive", "Model,Size,MediaType")
            TransformNode(XMLDoc, hwAudit, "Win32Printer", "Win32PrinterDriverName,Win32PrinterName", "Win32_Printer", "DriverName,Name")
            TransformNode(XMLDoc, hwAudit, "Win32Service", "Win32ServiceName,Win32ServiceStatus", "Win32_Service", "DisplayName,State")
            ' The computer-system transform runs after CPUInfo and Win32NetInformation, so it
            ' appends its PC_ fields to the same Win32_ComputerSystem element.
            TransformWin32SystemSlotNode(XMLDoc, hwAudit)
            TransformWin32ComputerSystemNode(XMLDoc, hwAudit)
            TransformNode(XMLDoc, hwAudit, "Win32Video", "Win32AdapterDescription,Win32Colours,Win32HorizontalResolution,Win32VerticalResolution,Win32VideoMemory", "Win32_VideoController", "Description,CurrentNumberOfColors,CurrentHorizontalResolution,CurrentVerticalResolution,AdapterRAM")
            TransformNode(XMLDoc, hwAudit, "Logins", "ProfileDateTime,LoginsUserName,LoginsFullName,BoxType", "Win32_Logins", "ProfileDateTime,LoginsUserName,LoginsFullName,BoxType")


            ' Security Audit
            TransformNode(XMLDoc, SecAudit, "AntispywareProduct", "CompanyName,DisplayName,ProductUpToDate,VersionNumber,ProductEnabled", "Win32_AntispywareProduct", "Manufacturer,Name,UpToDate,Version,Enabled")
            ' Security products get the same field names in all three tables, so they load through
            ' identical column sets.
            TransformNode(XMLDoc, SecAudit, "AntivirusProduct", "CompanyName,DisplayName,ProductUpToDate,VersionNumber,OnAccessScanningEnabled", "Win32_AntivirusProduct", "Manufacturer,Name,UpToDate,Version,Enabled")
            TransformNode(XMLDoc, SecAudit, "FirewallProduct", "CompanyName,DisplayName,ProductUpToDate,VersionNumber,Enabled", "Win32_FirewallProduct", "Manufacturer,Name,UpToDate,Version,Enabled")


            ' Delete original Win32 only tables
            '
            '
            DeleteNode(hwAudit, "CPUInfo")
            ' Deletion comes only after every transform, because CPUInfo and Win32Memory each feed
            ' two transforms. Removing them earlier would lose the second copy.
            DeleteNode(hwAudit, "Win32BiosInformation")
            DeleteNode(hwAudit, "Win32DeviceDrivers")
            DeleteNode(hwAudit, "Win32IOPort")
            DeleteNode(hwAudit, "Win32LogicDrive")
            DeleteNode(hwAudit, "Win32Memory")
            DeleteNode(hwAudit, "Win32Modem")
            DeleteNode(hwAudit, "Win32Mouse")
            DeleteNode(hwAudit, "Win32NetConnect")
            DeleteNode(hwAudit, "Win32OS")
            DeleteNode(hwAudit, "Win32PhysDrive")
            DeleteNode(hwAudit, "Win32Service")
            DeleteNode(hwAudit, "Win32Video")
            DeleteNode(hwAudit, "Win32SystemSlot")
            DeleteNode(hwAudit, "Win32ComputerSystem")
            DeleteNode(hwAudit, "Logins")
            DeleteNode(hwAudit, "Win32NIC")
            DeleteNode(hwAudit, "Win32NetIP")
            DeleteNode(hwAudit, "Win32NetIPX")
            DeleteNode(hwAudit, "Partition")
            DeleteNode(hwAudit, "LogicDrive")
            DeleteNode(hwAudit, "Win32NetInformation")
            DeleteNode(hwAudit, "Win32NetBIOS")

            ' The original security product elements are removed so that only the converted tables
            ' are loaded.
            DeleteNode(SecAudit, "AntispywareProduct")
            DeleteNode(SecAudit, "AntivirusProduct")
            DeleteNode(SecAudit, "FirewallProduct")

            ConvertToWMISchema = True

        Catch ex As Exception
            LogError(cMyClass & "ConvertToWMISchema", ex, False)
        End Try

exit_here:
        System.Diagnostics.Trace.WriteLine(cMyClass & "ConvertToWMISchema Complete")
    End Function

    ''' <summary>
    ''' Loads one AuditMachine. The hardware section's Admin element resolves the asset and its AID,
    ''' then every other hardware, software and security element is inserted through AddDBRecord. It
    ''' returns True when the children are walked without an exception, and False after an
    ''' exception, an abort or the licence limit.
    ''' </summary>
    Private Function ScanMachine(ByRef XMLDoc As XmlDocument, ByRef Node As XmlNode) As Boolean
        Dim Name As String
        Dim Count As Integer
        Dim Count2 As Integer
        Dim SubNode As XmlNodeList
        Dim AuditNodes As XmlNodeList
        Dim ScanMachineStatus As Boolean = False
        Dim WMIAudit As Boolean

        Try

            System.Diagnostics.Trace.WriteLine(cMyClass & "ScanMachine")

            WMIAudit = True
            Try
                WMIAudit = CBool(Node.Attributes("WMI").Value)
            Catch exWMI As Exception
            End Try

            ' check if we need to schema transform
            If m_IsWin32Asset Then
                ConvertToWMISchema(XMLDoc, Node)
            End If

            SubNode = Node.ChildNodes
            For Count = 0 To SubNode.Count - 1
                If m_Abort Then
                    System.Diagnostics.Trace.WriteLine(cMyClass & "ScanMachine Abort requested")
                    GoTo exit_here
                End If

                Name = SubNode.Item(Count).Name
                Select Case Name
                    Case "HardwareAudit"
                        System.Diagnostics.Trace.WriteLine(cMyClass & "ScanMachine HardwareAudit")
                        ' Init clears the previous machine's AID, asset ID and DataSets before
                        ' this machine's Admin element is read.
                        Init()
                        m_Section = "Hardware"
                        ' work out progress numbers
                        AuditNodes = SubNode.Item(Count).ChildNodes
                        ' Example: a HardwareAudit with 21 children reports progress from 0 to 20.
                        If AuditNodes.Count > 0 Then
                            m_MaxProgress = AuditNodes.Count - 1
                            m_Progress = 0

                            UpdateStatus()

                            ' get admin section in first
                            If AuditNodes.Item(0).Name = "Admin" Then
                                ' update hardware database
                                AddDBRecord(AuditNodes.Item(0))
                                If m_LicenceLimitReached Then
                                    GoTo exit_here
                                End If
                            End If
                            ' AID stays at -1 when the asset type was empty, the Asset row could
                            ' not be read, or a non-database error was logged. The remaining
                            ' elements are then skipped.
                            If m_AID > 0 Then
                                ' add other nodes
                                For Count2 = 1 To AuditNodes.Count - 1

                                    m_MaxProgress = AuditNodes.Count - 1
                                    m_Progress = Count2

                                    ' update hardware database
                                    AddDBRecord(AuditNodes.Item(Count2))

                                    If m_Abort Then
                                        System.Diagnostics.Trace.WriteLine(cMyClass & "ScanMachine Abort requested")
                                        GoTo exit_here
                                    End If

                                Next
                            Else
                                System.Diagnostics.Trace.WriteLine(cMyClass & "ScanMachine ERR HardwareAudit and no admin section")
                            End If
                        Else
                            System.Diagnostics.Trace.WriteLine(cMyClass & "ScanMachine No hardware nodes !!")
                        End If
                        System.Diagnostics.Trace.WriteLine(cMyClass & "ScanMachine End of HardwareAudit")

                    Case "SoftwareAudit"
                        System.Diagnostics.Trace.WriteLine("SoftwareAudit")
                        m_Section = "Software"
                        If m_AID > 0 Then

                            ' A Win32FilesFound element marks this audit as a full file audit. The
                            ' flag is read through FullFileAudit after the load.
                            If SubNode.Item(Count).SelectSingleNode("Win32FilesFound") Is Nothing Then
                            Else
                                System.Diagnostics.Trace.WriteLine(cMyClass & "ScanMachine Full file audit")
                                m_FullFileAudit = True
                            End If

                            ' work out progress numbers
                            AuditNodes = SubNode.Item(Count).ChildNodes
                            If AuditNodes.Count > 0 Then
                                m_MaxProgress = AuditNodes.Count - 1
                                m_Progress = 0
                                UpdateStatus()
                                ' Unlike the hardware loop, the software loop starts at index 0,
                                ' because no Admin element is expected here.
                                For Count2 = 0 To AuditNodes.Count - 1

                                    m_MaxProgress = AuditNodes.Count - 1
                                    m_Progress = Count2
                                    ' update software database
                                    AddDBRecord(AuditNodes.Item(Count2))

                                    If m_Abort Then
                                        System.Diagnostics.Trace.WriteLine(cMyClass & "ScanMachine Abort requested")
                                        GoTo exit_here
                                    End If

                                Next
                            Else
                                System.Diagnostics.Trace.WriteLine(cMyClass & "ScanMachine No software nodes !!")
                            End If
                        Else
                            System.Diagnostics.Trace.WriteLine(cMyClass & "ScanMachine ERR SoftwareAudit and no admin section")
                        End If
                        System.Diagnostics.Trace.WriteLine(cMyClass & "ScanMachine End of SoftwareAudit")

                    Case "SecurityAudit"
                        System.Diagnostics.Trace.WriteLine(cMyClass & "ScanMachine SecurityAudit")
                        m_Section = "Security"
                        ' work out progress numbers
                        AuditNodes = SubNode.Item(Count).ChildNodes
                        If AuditNodes.Count > 0 Then
                            m_MaxProgress = AuditNodes.Count - 1
                            m_Progress = 0
                            UpdateStatus()
                            ' Security elements are loaded only for an asset resolved by the
                            ' preceding hardware section.
                            If m_AID > 0 Then
                                For Count2 = 0 To AuditNodes.Count - 1

                                    m_MaxProgress = AuditNodes.Count - 1
                                    m_Progress = Count2
                                    ' update security database
                                    AddDBRecord(AuditNodes.Item(Count2))

                                    If m_Abort Then
                                        System.Diagnostics.Trace.WriteLine(cMyClass & "ScanMachine Abort requested")
                                        GoTo exit_here
                                    End If

                                Next
                            Else
                                System.Diagnostics.Trace.WriteLine(cMyClass & "ScanMachine ERR SecurityAudit and no admin section")
                            End If
                        Else
                            System.Diagnostics.Trace.WriteLine(cMyClass & "ScanMachine No security nodes !!")
                        End If
                        System.Diagnostics.Trace.WriteLine(cMyClass & "ScanMachine End of SecurityAudit")

                    ' Any other child name invalidates the AID, so software or security sections
                    ' after it in this machine are not loaded.
                    Case Else
                        System.Diagnostics.Trace.WriteLine("Unknown Name '" & SubNode.Item(Count).Name)
                        m_AID = -1

                End Select

            Next

            ' Reached only when every child was walked. An abort or licence stop jumps past it and
            ' returns False.
            ScanMachineStatus = True

        Catch ex_OleDB As OleDb.OleDbException
            System.Diagnostics.Trace.WriteLine(cMyClass & "ScanMachine Exception '" & ex_OleDB.Message & "'")

        Catch ex As Exception
            LogError(cMyClass & "ScanMachine", ex, False)
        End Try

exit_here:
        Return ScanMachineStatus
    End Function
    ''' <summary>
    ''' Inserts one row into the table named after Node, built from the children whose names match
    ''' the table schema. Admin and UserDefined take special existing-asset paths. It returns True
    ''' only when the insert or update succeeded or the UserDefined path finished.
    ''' </summary>
    Private Function AddDBRecord(ByRef Node As XmlNode) As Boolean
        Dim Count As Integer
        Dim SQLExt As String = ""
        Dim SQLSource As String = ""
        Dim TableName As String
        Dim nl As XmlNodeList
        Dim Status As Boolean = False

        Dim SQL As String
        Dim colNames As New ArrayList
        Dim colValues As New ArrayList
        Dim tempRow As DataRow
        Dim dTable As DataTable = Nothing
        Dim TempFieldName As String
        Dim ValidSchemeField As Boolean
        Dim x As Integer
        Dim s As String
        Dim NetworkAudit As Integer = 0

        TableName = Node.Name
        Try
            ' The schema rows give the column name in item 0, the type code in item 1 and, for
            ' strings, the maximum length in item 2. A table with no schema rows is skipped with a
            ' False result.
            m_db.TableSchema(TableName, dTable)
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(cMyClass & "AddDBRecord Failed to get schema for table '" & TableName & "' err " & ex.Message)
            GoTo exit_here
        End Try

        If dTable.Rows.Count = 0 Then
            GoTo exit_here
        End If

        nl = Node.ChildNodes
        m_Item = TableName

        UpdateStatus()

        For Count = 0 To nl.Count - 1

            TempFieldName = nl.Item(Count).Name.ToUpper
            ValidSchemeField = False
            For Each tempRow In dTable.Rows
                s = CStr(tempRow.Item(0))
                ' Field names match the schema without regard to case, and the schema's spelling s
                ' is what goes into the SQL.
                If TempFieldName = s.ToUpper Then
                    ValidSchemeField = True
                    'Process counters
                    Try
                        Select Case CInt(tempRow.Item(1))
                            '
                            ' String
                            '
                            Case DBAccess.Data_Types.typeString
                                Dim S2 As String
                                ' check data size to make sure it does not overflow c3 database
                                S2 = nl.Item(Count).InnerText
                                ' Example: with a column length of 50, a 60-character value keeps
                                ' its first 50 characters.
                                x = CInt(tempRow.Item(2))
                                If S2.Length > x Then
                                    S2 = S2.Substring(0, x)
                                End If

                                ' Empty values are omitted from the column list entirely, so the
                                ' database default applies.
                                If S2.Length > 0 Then
                                    If SQLExt.Length > 0 Then
                                        SQLExt &= ","
                                        SQLSource &= ","
                                    End If
                                    ProcessStringField(TableName, s, S2, SQLExt, SQLSource)
                                    colNames.Add(s)
                                    colValues.Add(S2)
                                End If
                            Case DBAccess.Data_Types.typeDateTime
                                Dim S2 As String
                                ' DateTime
                                S2 = nl.Item(Count).InnerText
                                If S2.Length > 0 Then
                                    ' The conversion happens before the separator is appended. If
                                    ' it throws, the column lists are left consistent and only
                                    ' this field is dropped.
                                    S2 = AgentDateTimeFormatToDate(S2)
                                    If SQLExt.Length > 0 Then
                                        SQLExt &= ","
                                        SQLSource &= ","
                                    End If
                                    SQLExt &= "[" & s & "]"
                                    SQLSource &= "'" & S2.Replace("'", "''") & "'"
                                    colNames.Add(s)
                                    colValues.Add(S2)
                                End If
                            Case DBAccess.Data_Types.typeInt32
                                Dim S2 As String
                                ' Integer

                                S2 = nl.Item(Count).InnerText
                                If S2.Length > 0 Then
                                    Dim i As Integer
                                    ' Parse happens before the separator is added. Text that is
                                    ' not a whole number throws into the handler below, and the
                                    ' field is left out without breaking the lists.
                                    i = Int32.Parse(S2)
                                    If SQLExt.Length > 0 Then
                                        SQLExt &= ","
                                        SQLSource &= ","
                                    End If
                                    SQLExt &= "[" & s & "]"
                                    SQLSource &= i.ToString
                                    colNames.Add(s)
                                    colValues.Add(i.ToString)
                                End If

                            Case DBAccess.Data_Types.typeInt16
                                Dim S2 As String
                                ' short

                                S2 = nl.Item(Count).InnerText
                                If S2.Length > 0 Then
                                    Dim i As Int16
                                    i = Int16.Parse(S2)
                                    If SQLExt.Length > 0 Then
                                        SQLExt &= ","
                                        SQLSource &= ","
                                    End If
                                    SQLExt &= "[" & s & "]"
                                    SQLSource &= i.ToString
                                    colNames.Add(s)
                                    colValues.Add(i.ToString)
                                End If

                            Case DBAccess.Data_Types.typeDecimal
                                Dim S2 As String
                                ' long

                                S2 = nl.Item(Count).InnerText
                                If S2.Length > 0 Then
                                    Dim i As Int64
                                    ' Decimal columns are parsed as Int64, so text with a
                                    ' fractional part fails and that field is dropped.
                                    i = Int64.Parse(S2)
                                    If SQLExt.Length > 0 Then
                                        SQLExt &= ","
                                        SQLSource &= ","
                                    End If
                                    SQLExt &= "[" & s & "]"
                                    SQLSource &= i.ToString
                                    colNames.Add(s)
                                    colValues.Add(i.ToString)
                                End If

                            Case Else
                                System.Diagnostics.Trace.WriteLine(cMyClass & "AddDBRecord Unknown data type " & CStr(tempRow.Item(1)))
                        End Select
                    Catch ex As Exception
                        System.Diagnostics.Trace.WriteLine(cMyClass & "AddDBRecord Err Table '" & TableName & "' Field '" & nl.Item(Count).Name & "' Data '" & nl.Item(Count).InnerText & "'")
                    End Try
                    Exit For
                End If
            Next

            If Not (ValidSchemeField) Then

                ' These names are not real columns but are still consumed, so they do not show up
                ' as unknown fields.
                Select Case TableName.ToUpper
                    Case "ADMIN"
                        If TempFieldName = "ASSETTYPE" Then
                            ValidSchemeField = True
                            m_AssetType = nl.Item(Count).InnerText
                            If m_AssetType = "win32" Then
                                m_AssetType = "Win32"
                            End If
                        End If

                        If TempFieldName = "NETWORKAUDIT" Then
                            ValidSchemeField = True
                            ' This parse sits outside the per-field handler. Non-numeric text
                            ' throws out of AddDBRecord, and ScanMachine then reports the machine
                            ' as in error.
                            NetworkAudit = Integer.Parse(nl.Item(Count).InnerText)
                        End If

                    Case "CAPTUREDFILE"
                        If TempFieldName = "FILECONTENTS" Then
                            ValidSchemeField = True
                        End If

                End Select

            End If

            If Not ValidSchemeField Then
                System.Diagnostics.Trace.WriteLine(cMyClass & "AddDBRecord Table '" & TableName & "' Field '" & nl.Item(Count).Name & "' not found '" & nl.Item(Count).InnerText & "'")
            End If

        Next

        If SQLExt.Length > 0 Then
            ' Check AssetID and get pk : AID
            If TableName.ToUpper = "ADMIN" Then

                ' ASSET table
                ' -----------
                AddUpdateAsset(m_AssetType, NetworkAudit)

                ' new asset
                ' ---------
                If m_LicenceLimitReached Then
                    GoTo exit_here
                End If

                ' old asset
                ' ---------
                If Not m_NewAsset Then
                    ' For an existing asset, the override deletes the stored Admin row and falls
                    ' through to insert the new one. Without it, only AuditDateTime is updated.
                    If m_OverRideManual Then
                        ' Manually override this assets info
                        Try
                            m_db.ExecuteNonQuery("DELETE FROM Admin WHERE AID = " & m_AID)
                        Catch ex As Exception
                            System.Diagnostics.Trace.WriteLine(cMyClass & "AddDBRecord Manual OverRide, failed to delete Admin")
                        End Try

                    Else

                        ' Force an 'update' if there is not already a record for it, we should update instead of inserting
                        ' ------------------------------------------------------------------------------------------------
                        For Count = 0 To colNames.Count - 1
                            ' Only the audit date is refreshed, and the other Admin columns keep
                            ' their stored values. The method leaves before the insert, so no
                            ' second Admin row is created.
                            If CStr(colNames.Item(Count)).ToUpper = "AUDITDATETIME" Then
                                Dim overwrite As String

                                SQL = "UPDATE Admin SET AuditDateTime = '" & CStr(colValues.Item(Count)).Replace("'", "''") & "' WHERE AID = " & m_AID
                                Try
                                    overwrite = m_db.ExecuteNonQuery(SQL)
                                    Status = True
                                Catch ex As Exception
                                    System.Diagnostics.Trace.WriteLine(cMyClass & "AddDBRecord Err: Failed to update entry !! " & ex.Message)
                                End Try

                                CollectNewAssetValues(TableName, colNames, colValues)
                                GoTo exit_here
                            End If
                        Next

                        ' Without an AuditDateTime field the existing asset falls through to the
                        ' insert below.
                        System.Diagnostics.Trace.WriteLine(cMyClass & "AddDBRecord failed to find AUDITDATETIME in admin record ?")
                    End If
                End If

            ElseIf Not m_NewAsset AndAlso TableName.ToUpper = "USERDEFINED" Then
                ' if user has selected this option
                If m_OverRideManual = True Then
                    If colNames.Count > 0 Then
                        SQL = ""
                        For Count = 0 To colNames.Count - 1
                            ' Only columns whose names start with UDFIELD are copied. Example:
                            ' UDField1 = 'Rack 4' gives "UPDATE UserDefined SET UDField1 = 'Rack
                            ' 4' WHERE AID = 7".
                            If CStr(colNames.Item(Count)).ToUpper.StartsWith("UDFIELD") Then
                                If SQL.Length = 0 Then
                                    SQL = "UPDATE UserDefined SET "
                                Else
                                    SQL &= ","
                                End If
                                SQL &= CStr(colNames.Item(Count)) & " = '" & CStr(colValues.Item(Count)).Replace("'", "''") & "' "
                            End If
                        Next
                        If SQL.Length > 0 Then
                            SQL &= "WHERE AID = " & m_AID
                            Dim overwrite As String
                            Try
                                overwrite = m_db.ExecuteNonQuery(SQL)
                            Catch ex As Exception
                                System.Diagnostics.Trace.WriteLine(cMyClass & "AddDBRecord Err: Failed to update entry !! " & ex.Message)
                            End Try
                        End If
                    End If
                Else
                    ' keep the manually entered information
                    System.Diagnostics.Trace.WriteLine(cMyClass & "AddDBRecord Ignore UserDefined")
                End If
                ' The existing-asset UserDefined path never inserts. It reports success whether
                ' the fields were overwritten or kept.
                Status = True
                GoTo exit_here

            ElseIf m_NewAsset AndAlso TableName.ToUpper = "USERDEFINED" Then
                Try
                    ' For a new asset, AddUpdateAsset has just inserted an empty UserDefined row.
                    ' It is deleted so the full row below can take its place.
                    m_db.ExecuteNonQuery("DELETE FROM UserDefined WHERE AID = " & m_AID)

                Catch ex As Exception
                End Try
            End If

            ' Update Db
            '
            If m_AID > 0 Then
                ' The values are recorded for change detection before the insert, so they are kept
                ' even if the insert fails.
                CollectNewAssetValues(TableName, colNames, colValues)

                ' save captured file data
                If TableName.ToUpper = "CAPTUREDFILE" Then
                    ' CapturedFile rows also store the saved file's local name. If saving fails,
                    ' the column is omitted.
                    SQL = SaveCapturedData(nl)
                    If SQL.Length > 0 Then
                        SQLExt &= ",[LocalFileName]"
                        SQLSource &= ",'" & SQL.Replace("'", "''") & "'"
                    End If
                End If

                ' Example: "INSERT INTO [Win32_BIOS] ([AID],[Manufacturer],[Version]) VALUES
                ' (7,'Acme','1.02')".
                SQL = "INSERT INTO [" & TableName & "] ([AID]," & SQLExt.ToString & ") VALUES (" & m_AID & "," & SQLSource.ToString & ")"
                Try
                    Dim Overwrite As String = m_db.ExecuteNonQuery(SQL)
                    Status = True
                Catch ex As Exception
                    System.Diagnostics.Trace.WriteLine(cMyClass & "AddDBRecord Err: Failed to insert entry !! " & ex.Message)
                End Try
            Else
                System.Diagnostics.Trace.WriteLine(cMyClass & "AddDBRecord AID not set !!!!")
            End If

        Else
            System.Diagnostics.Trace.WriteLine(cMyClass & "AddDBRecord '" & TableName & "' No data to update")
        End If

exit_here:
        Return Status
    End Function
    ''' <summary>
    ''' Appends one bracketed column name and one quoted value to the two SQL fragments, doubling
    ''' single quotes. The caller adds the separator first. For the Admin table it also records
    ''' AssetID, which later feeds UpdateStatus and AddUpdateAsset.
    ''' </summary>
    Private Function ProcessStringField(ByRef CurrentTableName As String, _
                    ByRef FieldName As String, _
                    ByRef Value As String, ByRef sql1 As String, ByRef sql2 As String) As Boolean

        Dim temp As String

        ProcessStringField = False
        'keep a note of the asset ID field
        Select Case CurrentTableName.ToUpper
            Case "ADMIN"
                If FieldName.ToUpper = "ASSETID" Then
                    m_AssetID = Value
                End If

        End Select

        temp = Value.Replace("'", "''")
        sql1 &= "[" & FieldName & "]"
        sql2 &= "'" & temp & "'"

        ProcessStringField = True

    End Function

    ''' <summary>
    ''' Finds or creates the Asset row for m_AssetID and AssetType and sets m_AID. An existing asset
    ''' is snapshotted and prepared for reload. A new asset is checked against the licence total
    ''' first. OleDb errors are rethrown to ScanMachine, and other errors are logged with m_AID
    ''' possibly still -1.
    ''' </summary>
    Private Sub AddUpdateAsset(ByVal AssetType As String, ByVal NetworkAudit As Integer)
        Dim doCheck As String
        Dim sql As String
        Dim sqlI As String
        Dim sqlU As String
        Dim Result As String
        Dim dt As DataTable

        System.Diagnostics.Trace.WriteLine(cMyClass & "AddUpdateAsset AssetID '" & m_AssetID & "' AssetType '" & AssetType & "'")
        ' AID is cleared first, so an empty asset type or a failed lookup leaves the caller with
        ' no asset.
        m_AID = -1
        If AssetType.Length > 0 Then

            Try

                ' Get ASSET Table PK
                sql = "SELECT AID FROM Asset WHERE AssetID = '" & m_AssetID.Replace("'", "''") & "' AND AssetType = '" & AssetType.Replace("'", "''") & "'"
                ' The insert is prepared alongside the lookup, so the same quoted AssetID and
                ' AssetType are used for both.
                sqlI = "INSERT INTO Asset (AssetID, AssetType, NetworkAudit) VALUES('" & m_AssetID.Replace("'", "''") & "', '" & AssetType.Replace("'", "''") & "', " & NetworkAudit & ")"


                Result = m_db.ExecuteScalar(sql)
                If Not Result Is Nothing AndAlso Result.Length > 0 Then
                    ' Asset already exists !!
                    m_AID = CInt(Result)
                    ' The snapshot is taken before DeleteAID runs, so m_dsCurrent holds the values
                    ' stored before this load.
                    CollectCurrentAssetValues(AssetType)

                    ' Make sure we do not have any duplicate asset data, this could happen if someone bulk loads / umodifies the db
                    DeleteAID(m_db, m_AID, m_hWnd, False, True)


                    ' Refreshes the NetworkAudit flag and the last-update time on the existing
                    ' Asset row.
                    sqlU = "UPDATE Asset" & _
                        " SET NetworkAudit = " & NetworkAudit & _
                        ", LastUpdateAnyRelated = " & SQLDateFormat(m_db, Date.Now) & _
                        " WHERE AID = " & m_AID
                    m_db.ExecuteNonQuery(sqlU)

                    ' check UserDefine
                    ' could have added manually previously 
                    dt = New DataTable
                    doCheck = "SELECT AID FROM UserDefined WHERE AID = " & m_AID
                    m_db.FillDataTable(doCheck, dt)
                    ' Ensures the UserDefined row exists, so the override update in AddDBRecord
                    ' has a row to change.
                    If dt.Rows.Count = 0 Then
                        doCheck = "INSERT INTO UserDefined (AID) VALUES (" & m_AID & ")"
                        m_db.ExecuteNonQuery(doCheck)
                    End If

                Else
                    ' Example: with 50 assets allowed and 50 stored, the limit flag is set and
                    ' m_AID stays -1, so no data for this machine is written.
                    m_NewAsset = True

                    ' check if we have a licence limit
                    If CurrentAssetTotal >= TotalAssetsAllowed Then
                        System.Diagnostics.Trace.WriteLine(cMyClass & "AddUpdateAsset Licence limit reached !! " & CurrentAssetTotal & " -> " & TotalAssetsAllowed)
                        m_LicenceLimitReached = True

                    Else
                        ' Try re-inserting asset id entry
                        m_db.ExecuteNonQuery(sqlI)

                        ' The new AID is read back with the same lookup, because the insert does
                        ' not return it.
                        Result = m_db.ExecuteScalar(sql)
                        If Not Result Is Nothing AndAlso Result.Length > 0 Then
                            m_AID = CInt(Result)
                            ' add UserDefined entry here as we might have got an entry via c3/plus
                            doCheck = "INSERT INTO UserDefined (AID) VALUES (" & m_AID & ")"
                            m_db.ExecuteNonQuery(doCheck)
                        Else
                            System.Diagnostics.Trace.WriteLine(cMyClass & "AddUpdateAsset", " Failed to add / get AID")
                        End If
                    End If
                End If

            Catch ex_OLEDB As OleDb.OleDbException
                ' Database errors go back to ScanMachine, which counts the machine as in error.
                System.Diagnostics.Trace.WriteLine(cMyClass & "AddUpdateAsset Err " & ex_OLEDB.Message)
                Throw

            Catch ex As Exception
                LogError(cMyClass & "AddUpdateAsset", ex, False)
            End Try

        Else
            System.Diagnostics.Trace.WriteLine(cMyClass & "AddUpdateAsset Asset type is zero length")
        End If

        System.Diagnostics.Trace.WriteLine(cMyClass & "AddUpdateAsset AID = " & m_AID)
    End Sub

    ''' <summary>
    ''' Builds m_dsCurrent by reading, for this AID, each column listed in ctlUpdates for the asset
    ''' type or 'common', with one SELECT per table. It then clones the schema into m_dsNew. When
    ''' file-match tracking is on, it also records the asset's current software licence packages in
    ''' Win32FileMatchChanges.
    ''' </summary>
    Private Sub CollectCurrentAssetValues(ByVal AssetType As String)
        Dim sql As String
        Dim rec As DataRow
        Dim TableName As String
        Dim ColName As String
        Dim NewTableName As String
        Dim DBTable As DataTable
        Dim count As Integer
        Dim dt As DataTable
        Dim afmWinSWHash As String
        Dim afmMajor As String
        Dim afmMinor As String
        Dim afmCompany As String

        Try
            System.Diagnostics.Trace.WriteLine(cMyClass & "CollectCurrentAssetValues Start")

            m_Item = "Collecting current asset values"
            UpdateStatus()

            ' Set up our variables
            m_dsCurrent = New DataSet
            ' m_dsNew is cleared here and recreated only when at least one table was read.
            m_dsNew = Nothing
            m_dtUpdates = New DataTable

            ' Get our current asset values
            '     Sort into useful tables
            '
            sql = "SELECT ctlUpdates.TableName, ctlUpdates.ColumnName, ctlUpdates.Description" & _
                " FROM ctlUpdates " & _
                " INNER JOIN ctlAssetTableMap ON ctlUpdates.TableName = ctlAssetTableMap.TableName" & _
                " WHERE (((ctlAssetTableMap.AssetType)='" & AssetType.Replace("'", "''") & "' Or (ctlAssetTableMap.AssetType)='common'))" & _
                " ORDER BY ctlUpdates.TableName, ctlUpdates.ColumnName;"
            ' Rows are ordered by table name, so all columns of one table arrive together. The
            ' grouping below depends on that order.
            m_db.FillDataTable(sql, m_dtUpdates)

            NewTableName = ""
            m_MaxProgress = m_dtUpdates.Rows.Count + 1
            m_Progress = 0
            UpdateStatus()
            ' Example: rows (Win32_BIOS, Manufacturer), (Win32_BIOS, Version), (Win32_Processor,
            ' Name) produce "SELECT [Manufacturer],[Version] FROM Win32_BIOS WHERE AID = 7" when
            ' the table name changes, then start "SELECT [Name]".
            For Each rec In m_dtUpdates.Rows

                ' Get data
                ' --------
                TableName = CStr(rec.Item(0))
                ColName = CStr(rec.Item(1))

                ' skip admin info
                ' ---------------
                If TableName.ToUpper = "ASSET" Then
                Else
                    If NewTableName = "" Then
                        NewTableName = TableName
                        sql = "SELECT "
                        count = 0
                    End If

                    If NewTableName = TableName Then
                        If count > 0 Then
                            sql &= ","
                        End If
                        sql &= "[" & ColName & "]"
                        count += 1
                    Else
                        sql &= " FROM " & NewTableName & " WHERE AID = " & m_AID
                        DBTable = New DataTable(NewTableName)
                        m_db.FillDataTable(sql, DBTable)
                        m_dsCurrent.Tables.Add(DBTable)
                        NewTableName = TableName
                        sql = "SELECT [" & ColName & "]"
                        count = 1
                    End If
                End If

                ' update progress
                ' ---------------
                m_Progress += 1
                UpdateStatus()
            Next
            ' current audit may have not be empty !! complete it
            If NewTableName <> "" Then
                ' The last table's query is only started inside the loop, so it is completed and
                ' run here.
                sql &= " FROM " & NewTableName & " WHERE AID = " & m_AID
                DBTable = New DataTable(NewTableName)
                m_db.FillDataTable(sql, DBTable)
                m_dsCurrent.Tables.Add(DBTable)
                NewTableName = ""
            End If

            ' Clone for later use
            If m_dsCurrent.Tables.Count > 0 Then
                ' Clone copies the table structure without rows, so m_dsNew has the same tables in
                ' the same order as m_dsCurrent. UpdateChanges pairs them by index.
                m_dsNew = m_dsCurrent.Clone
            End If

            ' One Win32FileMatchChanges row is written per licence-count package of this asset,
            ' with null package fields stored as empty strings.
            If UserSettings.TrackAssetFileMatchChanges Then

                ' Scan for File Match Exceptions
                '
                sql = "SELECT SWPackage.CryPackage,SWPackage.MajorVersion,SWPackage.MinorVersion,SWPackage.Company" & _
                    " FROM SWLicenceCounts" & _
                    " INNER JOIN SWPackage ON SWLicenceCounts.PAID = SWPackage.AID" & _
                    " WHERE SWLicenceCounts.AID = " & m_AID

                ' SoftwareMatchLevelExceptions are created in DBCollect
                ' ---------------------
                dt = New DataTable
                m_db.FillDataTable(sql, dt)
                For Each rec In dt.Rows
                    afmWinSWHash = ""
                    afmMajor = ""
                    afmMinor = ""
                    afmCompany = ""


                    If rec.IsNull(0) Then
                    Else
                        afmWinSWHash = CStr(rec.Item(0))
                    End If
                    If rec.IsNull(1) Then
                    Else
                        afmMajor = CStr(rec.Item(1))
                    End If
                    If rec.IsNull(2) Then
                    Else
                        afmMinor = CStr(rec.Item(2))
                    End If
                    If rec.IsNull(3) Then
                    Else
                        afmCompany = CStr(rec.Item(3))
                    End If

                    sql = "INSERT INTO Win32FileMatchChanges(AID, SWPacPackage, SWPacMajor, SWPacMinor, SWPacCompany) VALUES(" & m_AID & ",'" _
                        & afmWinSWHash.Replace("'", "''") & "','" & afmMajor.Replace("'", "''") & "','" & afmMinor.Replace("'", "''") & "','" & afmCompany.Replace("'", "''") & "')"
                    m_db.ExecuteNonQuery(sql)
                Next
            End If

        Catch ex As Exception
            LogError(cMyClass & "CollectCurrentAssetValues", ex, False)
        End Try
        System.Diagnostics.Trace.WriteLine(cMyClass & "CollectCurrentAssetValues End")
    End Sub
    ''' <summary>
    ''' Adds one row to the matching m_dsNew table from the parallel name and value lists. Names
    ''' that are not columns of that table are ignored, and the row is added only if at least one
    ''' name matched. It does nothing for a new asset, for the Asset table, or for tables not being
    ''' tracked.
    ''' </summary>
    Private Sub CollectNewAssetValues(ByVal TableName As String, ByRef colNames As ArrayList, ByRef colValues As ArrayList)
        Dim rec As DataRow
        Dim dt As DataTable
        Dim Idx As Integer
        Dim y As Integer
        Dim s As String
        Dim dt2 As Date
        Dim tdDay As Integer
        Dim tdMonth As Integer
        Dim tdYear As Integer
        Dim tdH As Integer
        Dim tdM As Integer
        Dim tdS As Integer
        Dim ds As String
        Dim valid As Integer

        ' add new row to dtNew if cd is defined
        Try

            If Not m_dsNew Is Nothing Then
                ' ignore Asset table
                If TableName.ToUpper = "ASSET" Then
                    Exit Sub
                End If

                dt = m_dsNew.Tables.Item(TableName)
                If dt Is Nothing Then
                    Exit Sub
                End If

                System.Diagnostics.Trace.WriteLine(cMyClass & "CollectNewAssetValues '" & TableName & "'")

                rec = dt.NewRow
                valid = 0
                For y = 0 To colNames.Count - 1
                    ' Only tracked columns are filled, and the others stay null in the new row.
                    Idx = dt.Columns.IndexOf(CStr(colNames.Item(y)))
                    If Idx >= 0 Then
                        s = dt.Columns.Item(CStr(colNames.Item(y))).DataType.ToString
                        Select Case s
                            Case "System.DateTime"
                                ' A date value must have two-digit fields at offsets 0, 3, 11, 14
                                ' and 17 and a four-digit year at offset 6. A value that does not
                                ' fit throws, and the whole row is abandoned with a log entry.
                                ds = CStr(colValues.Item(y))
                                tdDay = CInt(ds.Substring(0, 2))
                                tdMonth = CInt(ds.Substring(3, 2))
                                tdYear = CInt(ds.Substring(6, 4))
                                tdH = CInt(ds.Substring(11, 2))
                                tdM = CInt(ds.Substring(14, 2))
                                tdS = CInt(ds.Substring(17, 2))
                                dt2 = New Date(tdYear, tdDay, tdMonth, tdH, tdM, tdS)

                                rec.Item(Idx) = dt2

                            Case Else
                                rec.Item(Idx) = colValues.Item(y)
                        End Select
                        valid += 1
                    End If
                Next
                ' A row with no tracked columns is discarded, so it cannot be paired against a
                ' stored row.
                If valid > 0 Then
                    dt.Rows.Add(rec)
                End If
            End If

        Catch ex As Exception
            LogError(cMyClass & "CollectNewAssetValues", ex, False)
        End Try

    End Sub
    ''' <summary>
    ''' Compares the stored snapshot with the values from this load, table by table, and writes a
    ''' Changes row for each column that differs. Rows left unmatched in either set have each of
    ''' their non-null columns recorded with the other side blank. Both DataSets are emptied in the
    ''' process.
    ''' </summary>
    Private Sub UpdateChanges()
        Dim y As Integer
        Dim cDT As DataTable
        Dim nDT As DataTable
        Dim TableName As String
        Dim cRec As DataRow
        Dim nRec As DataRow
        Dim ColCount As Integer
        Dim OldVal As String
        Dim NewVal As String
        Dim sql As String
        Dim g() As DataRow
        Dim colName As String
        Dim Description As String
        Dim c As DataRow
        Dim colC As Integer
        Dim NewV As String
        Dim z As DataRow
        Dim colC2 As Integer
        Dim NewV2 As String
        Dim sql2 As String

        Try
            If m_dsNew Is Nothing OrElse m_dsCurrent Is Nothing Then
                Exit Sub
            End If

            ' make sure we don't get false positives
            ' --------------------------------------
            m_dsCurrent.AcceptChanges()
            m_dsNew.AcceptChanges()

            ' update progress
            ' ---------------
            m_Item = "Updating asset changes"

            ' look in all tables
            ' ------------------
            For y = 0 To m_dsCurrent.Tables.Count - 1
                ' Tables are paired by index. That works because m_dsNew was cloned from
                ' m_dsCurrent.
                cDT = m_dsCurrent.Tables.Item(y)
                nDT = m_dsNew.Tables.Item(y)

                TableName = cDT.TableName
                m_MaxProgress = m_dsCurrent.Tables.Count - 1
                m_Progress = y
                UpdateStatus()

                ' Whatever rows remain after RemoveEqualRows are paired by position, first with
                ' first.
                RemoveEqualRows(cDT, nDT)

                ' find differences
                ' ----------------
                Do While cDT.Rows.Count > 0
                    ' The paired loop stops when either side runs out. The loops below then handle
                    ' the leftovers of each side.
                    If nDT.Rows.Count <= 0 Then
                        Exit Do
                    End If

                    cRec = cDT.Rows.Item(0)
                    nRec = nDT.Rows.Item(0)

                    ' Values are compared as strings with null as empty. Example: stored
                    ' Manufacturer "A" and new "B" produce one Changes row with OldValue A and
                    ' NewValue B.
                    For ColCount = 0 To cDT.Columns.Count - 1
                        If cRec.IsNull(ColCount) Then
                            OldVal = ""
                        Else
                            OldVal = CStr(cRec.Item(ColCount))
                        End If

                        If nRec.IsNull(ColCount) Then
                            NewVal = ""
                        Else
                            NewVal = CStr(nRec.Item(ColCount))
                        End If

                        If OldVal <> NewVal Then
                            ' Get description
                            colName = cDT.Columns.Item(ColCount).ColumnName
                            Description = ""
                            ' The description is used only when exactly one ctlUpdates row
                            ' matches. Otherwise it is left blank.
                            g = m_dtUpdates.Select("TableName = '" & TableName & "' AND ColumnName = '" & colName & "'")
                            If g.Length = 1 Then
                                If g(0).IsNull(2) Then
                                Else
                                    Description = g(0).Item(2)
                                End If
                            End If

                            sql = "INSERT INTO Changes(AID, TableName, ColumnName, Description, OldValue, NewValue) VALUES(" & _
                                m_AID & ",'" & _
                                TableName.Replace("'", "''") & "','" & _
                                colName.Replace("'", "''") & "','" & _
                                Description.Replace("'", "''") & "','" & _
                                OldVal.Replace("'", "''") & "','" & _
                                NewVal.Replace("'", "''") & "')"

                            m_db.ExecuteNonQuery(sql)

                        End If

                    Next
                    ' Delete followed by AcceptChanges removes the rows for good, which makes
                    ' Rows.Count shrink and lets the loop end.
                    cDT.Rows.Item(0).Delete()
                    nDT.Rows.Item(0).Delete()
                    cDT.AcceptChanges()
                    nDT.AcceptChanges()
                Loop

                ' find new records added to the audit
                ' -----------------------------------
                Do While cDT.Rows.Count > 0
                    ' Stored rows with no counterpart are written with their value as OldValue and
                    ' an empty NewValue. Null columns are skipped.
                    c = cDT.Rows.Item(0)
                    For colC = 0 To cDT.Columns.Count - 1
                        If c.IsNull(colC) Then
                        Else
                            NewV = CStr(c.Item(colC))

                            colName = cDT.Columns.Item(colC).ColumnName
                            Description = ""
                            g = m_dtUpdates.Select("TableName = '" & TableName & "' AND ColumnName = '" & colName & "'")
                            If g.Length = 1 Then
                                If g(0).IsNull(2) Then
                                Else
                                    Description = g(0).Item(2)
                                End If
                            End If

                            sql = "INSERT INTO Changes(AID, TableName, ColumnName, Description, OldValue, NewValue) VALUES(" & _
                                m_AID & ",'" & _
                                TableName.Replace("'", "''") & "','" & _
                                colName.Replace("'", "''") & "','" & _
                                Description.Replace("'", "''") & "','" & _
                                NewV.Replace("'", "''") & "','" & _
                                "')"

                            m_db.ExecuteNonQuery(sql)

                        End If
                    Next
                    cDT.Rows.Item(0).Delete()
                    cDT.AcceptChanges()
                Loop

                ' find records removed from the audit
                ' -----------------------------------
                Do While nDT.Rows.Count > 0
                    ' Incoming rows with no counterpart are written with an empty OldValue and
                    ' their value as NewValue.
                    z = nDT.Rows.Item(0)
                    For colC2 = 0 To nDT.Columns.Count - 1
                        If z.IsNull(colC2) Then
                        Else
                            NewV2 = CStr(z.Item(colC2))

                            colName = nDT.Columns.Item(colC2).ColumnName
                            Description = ""
                            g = m_dtUpdates.Select("TableName = '" & TableName & "' AND ColumnName = '" & colName & "'")
                            If g.Length = 1 Then
                                If g(0).IsNull(2) Then
                                Else
                                    Description = g(0).Item(2)
                                End If
                            End If

                            sql2 = "INSERT INTO Changes(AID, TableName, ColumnName, Description, OldValue, NewValue) VALUES(" & _
                                m_AID & ",'" & _
                                TableName.Replace("'", "''") & "','" & _
                                colName.Replace("'", "''") & "','" & _
                                Description.Replace("'", "''") & "','" & _
                                "','" & _
                                NewV2.Replace("'", "''") & "')"

                            m_db.ExecuteNonQuery(sql2)

                        End If
                    Next
                    nDT.Rows.Item(0).Delete()
                    nDT.AcceptChanges()
                Loop

            Next


        Catch ex As Exception
            LogError(cMyClass & "UpdateChanges", ex, False)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the captured file from a CapturedFile element to the asset's folder under the
    ''' configured captured-files folder. The FileContents text is decoded two characters per byte.
    ''' It returns the created file's name, or an empty string when anything is missing, invalid or
    ''' failing.
    ''' </summary>
    Private Function SaveCapturedData(ByVal nl As XmlNodeList) As String
        Dim c As XmlNode
        Dim LocalFileName As String = ""
        Dim FilePath As String
        Dim FileContents As String
        Dim fs As IO.FileStream = Nothing
        Dim retVal As String = ""

        Try
            If m_AssetID Is Nothing OrElse m_AssetID.Length = 0 Then
                System.Diagnostics.Trace.WriteLine(cMyClass & "SaveCapturedData Err AssetID not set ?")
                GoTo exit_here
            End If

            'now iterate the nodes to get the filecontents
            ' and filename
            FileContents = ""
            FilePath = ""
            For Each c In nl
                System.Diagnostics.Trace.WriteLine(cMyClass & "SaveCapturedData Name '" & c.Name & "'")
                Select Case c.Name
                    Case "FullFileName"
                        FilePath = c.InnerText
                    Case "FileContents"
                        FileContents = c.InnerText
                End Select
            Next

            ' Both the original path and some content are required, and an empty captured file
            ' produces no local copy.
            If FileContents.Length = 0 OrElse FilePath.Length = 0 Then
                System.Diagnostics.Trace.WriteLine(cMyClass & "SaveCapturedData Err could not get contents and filename")
                GoTo exit_here
            End If

            LocalFileName = UserSettings.UserBase & "\" & UserSettings.Agent_CapturedFilesFolder
            If Not IO.Directory.Exists(LocalFileName) Then
                IO.Directory.CreateDirectory(LocalFileName)
            End If
            Dim CapturedFolder As String = LocalFileName
            ' Backslashes in the asset ID become underscores, so "OFFICE\PC01" gets the folder
            ' "OFFICE_PC01".
            LocalFileName = LocalFileName & "\" & m_AssetID.Replace("\", "_")
            ' The check rejects an asset ID that resolves outside the captured folder, such as
            ' "..", before any folder is created for it.
            If Not IsInsideFolder(CapturedFolder, LocalFileName) Then
                System.Diagnostics.Trace.WriteLine(cMyClass & "SaveCapturedData Err AssetID '" & m_AssetID & "' is not a valid folder name")
                LocalFileName = ""
                GoTo exit_here
            End If
            If Not IO.Directory.Exists(LocalFileName) Then
                IO.Directory.CreateDirectory(LocalFileName)
            End If
            ' The timestamp prefix keeps repeated captures of the same file apart. FullFileName
            ' "C:\cfg\boot.ini" yields a name ending in "_boot.ini".
            LocalFileName = LocalFileName & "\" & Now.ToString("yyyyMMdd_HHmmss_fff") & "_" & IO.Path.GetFileName(FilePath)

            fs = IO.File.Create(LocalFileName)
            Dim i As Integer
            Dim v As Integer

            For i = 0 To FileContents.Length - 1 Step 2
                ' Each character pair encodes one byte, with 'a' standing for 0: "bc" gives
                ' (98-97)*16 + (99-97) = 18, and "pp" gives 255. A pair outside this range throws,
                ' and the general handler logs it.
                v = (Asc(FileContents(i)) - 97) * 16 + Asc(FileContents(i + 1)) - 97
                fs.WriteByte(CByte(v))
            Next


            ' Only the file name is returned. AddDBRecord stores it in LocalFileName, and the
            ' folder follows from the asset ID.
            retVal = IO.Path.GetFileName(LocalFileName)

exit_here:
        Catch ex_io As IO.IOException
            System.Diagnostics.Trace.WriteLine(cMyClass & "SaveCapturedData Err failed to create '" & LocalFileName & "' " & ex_io.Message)

        Catch ex As Exception
            LogError(cMyClass & "SaveCapturedData", ex, False)

        Finally
            If Not fs Is Nothing Then
                fs.Close()
            End If
        End Try

        Return retVal

    End Function

    ''' <summary>
    ''' Resolves both paths and checks that the target starts with the base plus a trailing
    ''' separator, ignoring case. With base "C:\Data\Cap", "C:\Data\Cap\PC01" passes, while
    ''' "C:\Data\Cap2" and "C:\Data" fail.
    ''' </summary>
    Private Function IsInsideFolder(ByVal BaseFolder As String, ByVal TargetPath As String) As Boolean
        Dim fullBase As String = IO.Path.GetFullPath(BaseFolder).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        Dim fullTarget As String = IO.Path.GetFullPath(TargetPath)
        Return fullTarget.StartsWith(fullBase, StringComparison.OrdinalIgnoreCase)
    End Function


End Class
