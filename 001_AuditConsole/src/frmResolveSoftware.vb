' Runs software identification for the console on a worker thread that this dialog owns. The
' buttons, Start and LoadResolveFile set flags and pulse an AutoResetEvent. ResolveThread then
' wakes and first parses any queued results file into the database. On a start request it runs
' RemoteAudit.DoWMIAudit with MiniAudit set for this machine, followed by IdentifySoftwareViaWeb.
' That method marks known files through UpdatePAID and batches the remaining EXE rows into XML
' sections of at most cMaxFilesPerUpload entries; each section goes up with the compressed audit,
' is resolved by the master dictionary site, and its answer is written back through ParseResults
' and UpdateSWRecord, followed by one upload of unsent manual records. Worker-side control updates
' go through OnDialogThread, and m_StopResolve is polled at each stage, so a stop ends the run at
' the next check.
Option Explicit On

Imports System.Xml
Imports System.IO
Imports System.Threading
Imports System.Text
Imports System.Net

Public Class frmResolveSoftware

    ''' <summary>
    ''' Prefix for every trace line from this class, so a message reads as "frmResolveSoftware.Start
    ''' Already running".
    ''' </summary>
    Const cMyClass As String = "frmResolveSoftware."
    ''' <summary>
    ''' Upper bound on distinct software entries per uploaded section; IdentifySoftwareViaWeb uses
    ''' the smaller of this and the row count, so 250 rows give sections of 100 while 30 rows give a
    ''' limit of 30.
    ''' </summary>
    Const cMaxFilesPerUpload As Integer = 100

    ' Public so frmMain can set
    Public db As DBAccess

    ' Thread objects to log us in
    Private m_ResolveThread As System.threading.Thread
    ''' <summary>
    ''' Set only by Shutdown; ResolveThread checks it at the top of each pass and leaves its loop,
    ''' so the thread ends after the pass it is in.
    ''' </summary>
    Private m_ThreadShutdown As Boolean = False
    ''' <summary>
    ''' Wakes the worker: each Set releases one WaitOne and the event resets itself, so several Sets
    ''' made before the worker waits collapse into one wake-up, and the flags say what to do.
    ''' </summary>
    Private m_autoEvent As New AutoResetEvent(False)
    ''' <summary>
    ''' Request to run the audit and web resolve; set by Start or the Start button, cleared by the
    ''' worker at the end of each pass, and read by SetStartStopButtons to disable Start while a run
    ''' is pending.
    ''' </summary>
    Private m_StartResolve As Boolean = False
    ''' <summary>
    ''' Polled by the worker, the web helpers and ParseResults; once True each returns at its next
    ''' check, and the worker clears it with the other flags when the pass ends.
    ''' </summary>
    Private m_StopResolve As Boolean = False
    ''' <summary>
    ''' When True the worker closes the dialog with OK after its pass; Start sets it and the Close
    ''' button clears it, so a dialog the user closed is not hidden again.
    ''' </summary>
    Private m_HideOnComplete As Boolean = False
    ''' <summary>
    ''' True while the worker is loading a file or running a resolve; IsRunning, Start,
    ''' btnClose_Click and the button state all read it.
    ''' </summary>
    Private m_IsRunning As Boolean = False
    ''' <summary>
    ''' A new audit object is built for each start request, writing into m_MiniAuditDoc.
    ''' </summary>
    Private WithEvents m_Audit As RemoteAudit
    Private m_Result As String
    ''' <summary>
    ''' Holds the audit XML between the audit and IdentifySoftwareViaWeb, which saves it to a stream
    ''' and drops the reference.
    ''' </summary>
    Private m_MiniAuditDoc As XmlDocument
    ''' <summary>
    ''' The left panel shows the worker state (Running, Waiting for start) and m_panel2 shows the
    ''' current step; Initialize replaces both instances before adding them to the status bar.
    ''' </summary>
    Private m_panel1 As StatusBarPanel = New StatusBarPanel
    Private m_panel2 As StatusBarPanel = New StatusBarPanel
    ''' <summary>
    ''' Running total of resolved records shown in txtResolvedSoFar; reset at the start of each pass
    ''' and incremented by ParseResults across all sections of the run.
    ''' </summary>
    Private m_Count As Integer
    ''' <summary>
    ''' Path queued by LoadResolveFile; a value other than Nothing means a load is pending, and the
    ''' worker clears it in Finally whether or not the load worked, which lets the next
    ''' LoadResolveFile be accepted.
    ''' </summary>
    Private m_ResolveFileToLoad As String

    ''' <summary>
    ''' Building the form also starts the worker thread through Initialize, so each instance owns
    ''' one thread until Shutdown.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Call Initialize()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Reads the flag the worker sets, so a caller can poll it to learn whether a load or resolve
    ''' is under way.
    ''' </summary>
    Public Function IsRunning() As Boolean
        Trace.WriteLine(cMyClass & "IsRunning " & m_IsRunning)
        Return m_IsRunning
    End Function

    ''' <summary>
    ''' Queues a results file for the worker and wakes it. Returns Nothing when the file is
    ''' accepted; if an earlier file is still pending, it returns a message naming that file and
    ''' drops the new name, though the event is still set.
    ''' </summary>
    Public Function LoadResolveFile(ByVal FileName As String) As String
        Trace.WriteLine(cMyClass & "LoadResolveFile '" & FileName & "'")

        Dim Res As String = Nothing

        If m_ResolveFileToLoad Is Nothing Then
            ' Set file to load
            m_ResolveFileToLoad = FileName
        Else
            Res = "Load of file '" & m_ResolveFileToLoad & "' not complete"
        End If

        ' Start the load
        m_autoEvent.Set()

        Return Res
    End Function

    ''' <summary>
    ''' Programmatic start: marks the dialog to hide itself with OK when the run ends, then signals
    ''' the worker unless a pass is running; in that case only the hide flag changes, so the current
    ''' run closes the dialog when it finishes.
    ''' </summary>
    Public Sub Start()
        m_HideOnComplete = True
        If m_IsRunning = False Then
            Trace.WriteLine(cMyClass & "Start Signal worker thread")
            ' Signal worker thread
            m_StartResolve = True
            m_autoEvent.Set()
        Else
            ' Already running
            Trace.WriteLine(cMyClass & "Start Already running")
        End If
    End Sub

    ''' <summary>
    ''' Hides rather than closes, so the form and its worker thread survive for the next show.
    ''' Cancel tells the caller that work is still in progress and OK that it was idle; clearing
    ''' m_HideOnComplete keeps the worker from hiding the dialog a second time.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        Trace.WriteLine(cMyClass & "btnClose_Click")

        m_HideOnComplete = False

        If m_IsRunning = True Then
            Me.DialogResult = DialogResult.Cancel
        Else
            Me.DialogResult = DialogResult.OK
        End If

        Me.Hide()
    End Sub

    Private Sub frmResolveSoftware_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Trace.WriteLine(cMyClass & "frmResolveSoftware_Load")
    End Sub

    ''' <summary>
    ''' Unlike Start, this has no running check and does not set the dialog to hide when done; the
    ''' buttons are updated before the wake so Start is disabled at once.
    ''' </summary>
    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click

        Trace.WriteLine(cMyClass & "btnStart_Click Signal worker thread")

        ' Signal worker thread
        m_StartResolve = True

        SetStartStopButtons()

        ' Go thread go
        m_autoEvent.Set()

    End Sub

    ''' <summary>
    ''' Only sets the flag; the worker notices it at its next poll, and Stop stays disabled until
    ''' the worker's end-of-pass reset.
    ''' </summary>
    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        Trace.WriteLine(cMyClass & "btnStop_Click Stop requested")
        m_StopResolve = True
        SetStartStopButtons()
    End Sub

    ''' <summary>
    ''' Start is disabled while a run is requested or running, and Stop is enabled then unless a
    ''' stop is already pending; both revert when idle. Off the dialog thread the call re-posts
    ''' itself with BeginInvoke, which is why the worker may call it directly.
    ''' </summary>
    Private Sub SetStartStopButtons()
        If Me.IsHandleCreated AndAlso Me.InvokeRequired Then
            Me.BeginInvoke(New MethodInvoker(AddressOf SetStartStopButtons))
        ElseIf (m_StartResolve Or m_IsRunning) = True Then
            btnStart.Enabled = False
            If m_StopResolve = True Then
                btnStop.Enabled = False
            Else
                btnStop.Enabled = True
            End If
        Else
            btnStart.Enabled = True
            btnStop.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Sets up the two status panels, the initial button state and the worker thread; an exception
    ''' is logged, and the form may then have no worker, which Shutdown allows for.
    ''' </summary>
    Private Sub Initialize()
        Try

            Trace.WriteLine(cMyClass & "Initialize")

            m_panel1 = New StatusBarPanel
            m_panel2 = New StatusBarPanel

            m_panel1.BorderStyle = StatusBarPanelBorderStyle.Sunken
            m_panel1.AutoSize = StatusBarPanelAutoSize.None
            ' A fixed width keeps the state text in place while the spring panel takes the rest of
            ' the bar.
            m_panel1.Width = 100

            m_panel2.BorderStyle = StatusBarPanelBorderStyle.Sunken
            m_panel2.AutoSize = StatusBarPanelAutoSize.Spring

            SetStartStopButtons()

            StatusBar1.ShowPanels = True

            StatusBar1.Panels.Add(m_panel1)
            StatusBar1.Panels.Add(m_panel2)


            ' The thread runs ResolveThread at BelowNormal priority; IsBackground is not set, so
            ' it is a foreground thread that keeps running until Shutdown sets m_ThreadShutdown.
            m_ResolveThread = New Thread(AddressOf ResolveThread)
            m_ResolveThread.Name = "Resolve Software"
            m_ResolveThread.Priority = ThreadPriority.BelowNormal
            ' Start the thread
            m_ResolveThread.Start()

        Catch ex As Exception
            Call LogError(cMyClass & "Initialize", ex, False)
        End Try
    End Sub

    ' Called at program termination to terminate the thread

    Public Sub Shutdown()

        Trace.WriteLine(cMyClass & "Shutdown Stopping worker thread")

        ' Initialize may have ended before the thread was created.
        If m_ResolveThread Is Nothing Then
            ' Was not running
            Exit Sub
        End If

        ' Terminate the thread
        Try
            ' Both flags are set so running work stops at its next poll and the loop exits on its
            ' next pass; the event is then set to cut the 30 second wait short. Shutdown does not
            ' wait for the thread to end, and exceptions here are swallowed.
            m_ThreadShutdown = True
            m_StopResolve = True
            ' Signal worker thread
            Trace.WriteLine(cMyClass & "Shutdown Signal worker thread")
            If m_autoEvent Is Nothing = False Then
                m_autoEvent.Set()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ' Code executed by the observer thread
    Private Sub ResolveThread()

        ' Each pass does at most two jobs in order, a pending file load and then a requested
        ' resolve, and both can run in the same pass. It then resets flags and controls and waits;
        ' exceptions in a pass are logged and the loop continues.
        Trace.WriteLine(cMyClass & "ResolveThread Starting")

        While True
            Try
                If m_ThreadShutdown = True Then Exit While

                ' The file-load path parses a saved results document with progress shown, and
                ' makes no web requests.
                If m_ResolveFileToLoad Is Nothing = False Then
                    Dim doc As XmlDocument

                    Try
                        ' Load a resolved file
                        SetStatus(m_panel1, "Running")
                        m_IsRunning = True
                        SetCount(txtResolvedSoFar, "")
                        SetCount(txtTotalToResolve, "")
                        ' The counters restart so the totals reflect this load only.
                        m_Count = 0

                        Trace.WriteLine(cMyClass & "ResolveThread Load resolve file '" & m_ResolveFileToLoad & "'")

                        ' A missing file is only traced; the pass still resets the controls as
                        ' usual.
                        If File.Exists(m_ResolveFileToLoad) = True Then
                            doc = New XmlDocument
                            SetStatus(m_panel2, "Loading resolve file")
                            doc.Load(m_ResolveFileToLoad)

                            ' Parse the results back into the database
                            Call ParseResults(doc, True)
                        Else
                            Trace.WriteLine(cMyClass & "ResolveThread File '" & m_ResolveFileToLoad & "' does not exist")
                        End If
                    Catch ex As Exception
                        Call LogError(cMyClass & "ResolveThread", ex, False)
                    Finally
                        ' Cleared even after a failure, so a bad file is not retried on every
                        ' wake.
                        m_ResolveFileToLoad = Nothing
                    End Try
                End If

                ' Do not do any proceesing till signaled
                If m_StartResolve Then
                    ' The resolve needs a fresh audit of this machine, because the audit is sent
                    ' with each section.
                    Dim Name As String
                    SetStatus(m_panel1, "Running")
                    m_IsRunning = True
                    SetCount(txtResolvedSoFar, "")
                    SetCount(txtTotalToResolve, "")
                    m_Count = 0
                    ' Use our machine name
                    Name = System.Environment.MachineName
                    m_MiniAuditDoc = New XmlDocument
                    ' The audit is built for the local machine name with Nothing and two empty
                    ' strings for the other arguments and writes into m_MiniAuditDoc; a non-empty
                    ' Result after DoWMIAudit counts as failure and no web work is done.
                    m_Audit = New RemoteAudit(Nothing, m_MiniAuditDoc, Name, "", "")
                    m_Audit.MiniAudit = True
                    m_Audit.DoWMIAudit()
                    If m_Audit.Result.Length > 0 Then
                        ' Audit failed
                        Trace.WriteLine(cMyClass & "ResolveThread Audit failed")
                        SetStatus(m_panel2, "Audit failed")
                    Else
                        ' A stop pressed during the audit skips the web work.
                        If m_StopResolve = False Then
                            SetStatus(m_panel2, "Check internet connection")
                            Call IdentifySoftwareViaWeb()
                        End If
                        SetStatus(m_panel2, "")
                    End If

                End If

                ' The end of a pass is reached after a load, a resolve, or just a 30 second
                ' timeout, so idle passes also reset the controls.
                m_IsRunning = False

                ' On exit of the processing reset controls
                m_StartResolve = False
                ' Clearing the stop flag here means a stop pressed while idle is discarded at the
                ' next pass.
                m_StopResolve = False
                SetProgress(0)
                SetStartStopButtons()
                ' The hide comes after m_IsRunning is cleared, so a caller that regains control
                ' once the dialog is hidden sees IsRunning False.
                If m_HideOnComplete Then
                    m_HideOnComplete = False
                    Call HideOnComplete()
                End If

                SetStatus(m_panel1, "Waiting for start")
                ' The wait below times out after 30000 ms, so the loop also wakes every 30 seconds
                ' without a signal and re-checks m_ThreadShutdown, m_ResolveFileToLoad and
                ' m_StartResolve.
                Trace.WriteLine(cMyClass & "ResolveThread waiting for signal", "V")

                ' Wait to start again
                m_autoEvent.WaitOne(30000, False)

            Catch ex As Exception
                ' An error in a pass is logged and the loop goes on to the next pass instead of
                ' ending the thread.
                Call LogError(cMyClass & "ResolveThread", ex, False)
            End Try
        End While

        Trace.WriteLine(cMyClass & "ResolveThread Exit")
    End Sub

    ' Closes the dialog with OK on the thread that owns it
    Private Sub HideOnComplete()
        ' Uses Invoke rather than BeginInvoke, so the worker blocks until the dialog has been
        ' given DialogResult OK and hidden.
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf HideOnComplete))
        Else
            Me.DialogResult = DialogResult.OK
            Me.Hide()
        End If
    End Sub

    ' The worker thread's control updates, each made on the thread that owns the dialog while it has
    ' a window (Mono keeps InvokeRequired True after the closed dialog's window is gone)
    Private Sub OnDialogThread(ByVal Update As MethodInvoker)
        ' BeginInvoke queues the update and returns at once, so updates arrive in order but after
        ' the worker has moved on; without a window the update runs on the calling thread.
        If Me.IsHandleCreated AndAlso Me.InvokeRequired Then
            Me.BeginInvoke(Update)
        Else
            Update()
        End If
    End Sub

    Private Sub SetStatus(ByVal Panel As StatusBarPanel, ByVal Text As String)
        ' The lambda captures Panel and Text, so the queued update uses the values from this call
        ' even if the worker sets the panel again before it runs.
        OnDialogThread(Sub() Panel.Text = Text)
    End Sub

    ''' <summary>
    ''' Value is an Object so the same helper can blank a box with an empty string or show an
    ''' integer count.
    ''' </summary>
    Private Sub SetCount(ByVal Box As Infragistics.Win.UltraWinEditors.UltraTextEditor, ByVal Value As Object)
        OnDialogThread(Sub() Box.Value = Value)
    End Sub

    Private Sub SetProgress(ByVal Value As Integer)
        OnDialogThread(Sub() UltraProgressBar1.Value = Value)
    End Sub

    Private Sub SetProgressMaximum(ByVal Maximum As Integer)
        OnDialogThread(Sub() UltraProgressBar1.Maximum = Maximum)
    End Sub

    ''' <summary>
    ''' Starts an empty document for unidentified files: an XML declaration and an Unresolved root
    ''' holding ConsoleVersion, a fixed Account text and an empty UnmatchedSoftware element, which
    ''' is returned as the parent for AddDocElement. The document must be empty, since a second root
    ''' element cannot be appended; errors are traced and rethrown.
    ''' </summary>
    Private Function AddDocHeader(ByRef doc As XmlDocument) As XmlNode
        Dim Xregnodeheader As XmlNode
        Dim newRegElement As XmlNode
        Dim RootNode As XmlNode
        Trace.WriteLine(cMyClass & "AddDocHeader")

        Try
            Xregnodeheader = Nothing

            'Create Instruction Node
            RootNode = doc.CreateNode(XmlNodeType.XmlDeclaration, "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " ?>", "")
            doc.appendChild(RootNode)

            ' Create the output root
            RootNode = doc.CreateNode(XmlNodeType.Element, "Unresolved", "")
            doc.appendChild(RootNode)
            '------------------------------------------------------------------
            'Equates To <Unresolved>
            '------------------------------------------------------------------

            'Add ConsoleVersion element
            newRegElement = doc.CreateNode(XmlNodeType.Element, "ConsoleVersion", "")
            newRegElement.InnerText = Application.ProductVersion
            RootNode.appendChild(newRegElement)

            newRegElement = doc.CreateNode(XmlNodeType.Element, "Account", "")
            newRegElement.InnerText = "Testing ONLY"
            RootNode.appendChild(newRegElement)

            ' Create the output node
            newRegElement = doc.CreateNode(XmlNodeType.Element, "UnmatchedSoftware", "")
            RootNode.appendChild(newRegElement)
            Xregnodeheader = newRegElement

        Catch ex As Exception
            Trace.WriteLine(cMyClass & "AddDocHeader Err " & ex.Message)
            Throw
        End Try
        Return Xregnodeheader
    End Function

    ''' <summary>
    ''' Same layout as AddDocHeader, but with ManuallyResolved as the root and
    ''' ManuallyResolvedSoftware as the returned parent for AddManDocElement.
    ''' </summary>
    Private Function AddManDocHeader(ByRef doc As XmlDocument) As XmlNode
        Dim Xregnodeheader As XmlNode
        Dim newRegElement As XmlNode
        Dim RootNode As XmlNode
        Trace.WriteLine(cMyClass & "AddManDocHeader")

        Try
            Xregnodeheader = Nothing

            'Create Instruction Node
            RootNode = doc.CreateNode(XmlNodeType.XmlDeclaration, "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " ?>", "")
            doc.appendChild(RootNode)

            ' Create the output root
            RootNode = doc.CreateNode(XmlNodeType.Element, "ManuallyResolved", "")
            doc.appendChild(RootNode)
            '------------------------------------------------------------------
            'Equates To <ManuallyResolved>
            '------------------------------------------------------------------

            'Add ConsoleVersion element
            newRegElement = doc.CreateNode(XmlNodeType.Element, "ConsoleVersion", "")
            newRegElement.InnerText = Application.ProductVersion
            RootNode.appendChild(newRegElement)

            newRegElement = doc.CreateNode(XmlNodeType.Element, "Account", "")
            newRegElement.InnerText = "Testing ONLY"
            RootNode.appendChild(newRegElement)

            ' Create the output node
            newRegElement = doc.CreateNode(XmlNodeType.Element, "ManuallyResolvedSoftware", "")
            RootNode.appendChild(newRegElement)
            Xregnodeheader = newRegElement

        Catch ex As Exception
            Trace.WriteLine(cMyClass & "AddManDocHeader Err " & ex.Message)
            Throw
        End Try
        Return Xregnodeheader
    End Function

    ''' <summary>
    ''' Appends one Software element under root with nine children in a fixed order, writing the
    ''' integer size and magic as decimal text, for example 2048 as "2048". Nothing is checked, so
    ''' repeated calls with the same values add duplicates; IdentifySoftwareViaWeb avoids that by
    ''' skipping adjacent repeats.
    ''' </summary>
    Private Sub AddDocElement(ByRef doc As XmlDocument, ByRef root As XmlNode, _
                        ByRef FileName As String, ByRef FileSize As Integer, ByRef FileMagic As Integer, _
                        ByRef CompanyName As String, ByRef InternalName As String, ByRef OriginalName As String, _
                        ByRef ProductName As String, ByRef ProductVersion As String, ByRef FilePath As String)
        Dim newRegElement As XmlNode
        Dim SoftElem As XmlNode

        Trace.WriteLine(cMyClass & "AddDocHeader")

        ' Put in the base registry element
        SoftElem = doc.CreateNode(XmlNodeType.Element, "Software", "")
        ' Add filename element
        newRegElement = doc.CreateNode(XmlNodeType.Element, "FileName", "")
        newRegElement.InnerText = FileName
        SoftElem.appendChild(newRegElement)
        ' Add size element
        newRegElement = doc.CreateNode(XmlNodeType.Element, "FileSize", "")
        newRegElement.InnerText = FileSize
        SoftElem.appendChild(newRegElement)
        ' Add magic element
        newRegElement = doc.CreateNode(XmlNodeType.Element, "FileMagic", "")
        newRegElement.InnerText = FileMagic
        SoftElem.appendChild(newRegElement)
        ' Add CompanyNameelement
        newRegElement = doc.CreateNode(XmlNodeType.Element, "CompanyName", "")
        newRegElement.InnerText = CompanyName
        SoftElem.appendChild(newRegElement)
        ' Add InternalName element
        newRegElement = doc.CreateNode(XmlNodeType.Element, "InternalName", "")
        newRegElement.InnerText = InternalName
        SoftElem.appendChild(newRegElement)
        ' Add OriginalName element
        newRegElement = doc.CreateNode(XmlNodeType.Element, "OriginalName", "")
        newRegElement.InnerText = OriginalName
        SoftElem.appendChild(newRegElement)
        ' Add ProductName element
        newRegElement = doc.CreateNode(XmlNodeType.Element, "ProductName", "")
        newRegElement.InnerText = ProductName
        SoftElem.appendChild(newRegElement)
        ' Add ProductVersion element
        newRegElement = doc.CreateNode(XmlNodeType.Element, "ProductVersion", "")
        newRegElement.InnerText = ProductVersion
        SoftElem.appendChild(newRegElement)
        ' Add FilePath element
        newRegElement = doc.CreateNode(XmlNodeType.Element, "FilePath", "")
        newRegElement.InnerText = FilePath
        SoftElem.appendChild(newRegElement)
        root.appendChild(SoftElem)
    End Sub

    ''' <summary>
    ''' Builds a manual Software record: the package fields come first, then an empty RegistryName
    ''' and Identifying reduced to 0 or 1, then the file fields. The version-info tags carry a File
    ''' prefix (FileCompanyName, FileInternalName and so on), unlike the tags AddDocElement writes.
    ''' </summary>
    Private Sub AddManDocElement(ByRef doc As XmlDocument, ByRef root As XmlNode, _
                        ByRef Manufacturer As String, ByRef Package As String, ByRef MajorVersion As String, ByRef MinorVersion As String, ByRef Identifying As Integer, _
                        ByRef FileName As String, ByRef FileSize As Integer, ByRef FileMagic As Integer, _
                        ByRef CompanyName As String, ByRef InternalName As String, ByRef OriginalName As String, _
                        ByRef ProductName As String, ByRef ProductVersion As String, ByRef FilePath As String)
        Dim newRegElement As XmlNode
        Dim SoftElem As XmlNode

        Trace.WriteLine(cMyClass & "AddManDocElement")

        ' Put in the base registry element
        SoftElem = doc.CreateNode(XmlNodeType.Element, "Software", "")

        ' Add Manufacturer Name element
        newRegElement = doc.CreateNode(XmlNodeType.Element, "Manufacturer", "")
        newRegElement.InnerText = Manufacturer
        SoftElem.appendChild(newRegElement)
        ' Add Package Name element
        newRegElement = doc.CreateNode(XmlNodeType.Element, "Package", "")
        newRegElement.InnerText = Package
        SoftElem.appendChild(newRegElement)
        ' Add Major element
        newRegElement = doc.CreateNode(XmlNodeType.Element, "MajorVersion", "")
        newRegElement.InnerText = MajorVersion
        SoftElem.appendChild(newRegElement)
        ' Add Minor element
        newRegElement = doc.CreateNode(XmlNodeType.Element, "MinorVersion", "")
        newRegElement.InnerText = MinorVersion
        SoftElem.appendChild(newRegElement)
        ' Add Registry element
        newRegElement = doc.CreateNode(XmlNodeType.Element, "RegistryName", "")
        newRegElement.InnerText = ""
        SoftElem.appendChild(newRegElement)
        ' Add Identifying element
        newRegElement = doc.CreateNode(XmlNodeType.Element, "Identifying", "")
        ' Any non-zero value is written as 1, so -1 and 5 both give "1".
        If Identifying <> 0 Then
            newRegElement.InnerText = CStr(1)
        Else
            newRegElement.InnerText = CStr(0)
        End If
        SoftElem.appendChild(newRegElement)
        ' Add filename element
        newRegElement = doc.CreateNode(XmlNodeType.Element, "FileName", "")
        newRegElement.InnerText = FileName
        SoftElem.appendChild(newRegElement)
        ' Add size element
        newRegElement = doc.CreateNode(XmlNodeType.Element, "FileSize", "")
        newRegElement.InnerText = FileSize
        SoftElem.appendChild(newRegElement)
        ' Add magic element
        newRegElement = doc.CreateNode(XmlNodeType.Element, "FileMagic", "")
        newRegElement.InnerText = FileMagic
        SoftElem.appendChild(newRegElement)
        ' Add CompanyNameelement
        newRegElement = doc.CreateNode(XmlNodeType.Element, "FileCompanyName", "")
        newRegElement.InnerText = CompanyName
        SoftElem.appendChild(newRegElement)
        ' Add InternalName element
        newRegElement = doc.CreateNode(XmlNodeType.Element, "FileInternalName", "")
        newRegElement.InnerText = InternalName
        SoftElem.appendChild(newRegElement)
        ' Add OriginalName element
        newRegElement = doc.CreateNode(XmlNodeType.Element, "FileOriginalName", "")
        newRegElement.InnerText = OriginalName
        SoftElem.appendChild(newRegElement)
        ' Add ProductName element
        newRegElement = doc.CreateNode(XmlNodeType.Element, "FileProductName", "")
        newRegElement.InnerText = ProductName
        SoftElem.appendChild(newRegElement)
        ' Add ProductVersion element
        newRegElement = doc.CreateNode(XmlNodeType.Element, "FileProductVersion", "")
        newRegElement.InnerText = ProductVersion
        SoftElem.appendChild(newRegElement)
        ' Add FilePath element
        newRegElement = doc.CreateNode(XmlNodeType.Element, "FilePath", "")
        newRegElement.InnerText = FilePath
        SoftElem.appendChild(newRegElement)
        root.appendChild(SoftElem)
    End Sub

    '-------------------------------------------------------------------------------
    ' Sub:  IdentifySoftwareViaWeb()
    ' Desc: Sends the details of unidentified software files to the master
    '       dictionary web site in sections. The results are loaded back into
    '       the database
    ' Parms: N/A
    '-------------------------------------------------------------------------------
    Private Sub IdentifySoftwareViaWeb()
        Dim dt As New DataTable
        Dim doc As XmlDocument = Nothing
        Dim root As XmlNode = Nothing
        Dim LastFileNameStr As String
        Dim LastMagicInt As Integer
        Dim LastFileSizeInt As Integer
        Dim Magic As Integer
        Dim FileName As String
        Dim Size As Integer
        Dim CompanyName, InternalName, OriginalName, ProductName, ProductVersion, FilePath As String
        Dim SQL As String
        Dim Manufacturer, Package, MajorVersion, MinorVersion As String
        Dim Identifying As Integer
        Dim MaxPerSection As Integer
        Dim SectionCount As Integer
        Dim NewCount As Integer
        Dim SkipCount As Integer
        Dim FailedSend As Boolean

        Trace.WriteLine(cMyClass & "IdentifySoftwareViaWeb")

        Try

            ' When InternetOK returns False nothing is sent, not even the manual records.
            If InternetOK() = False Then
                Trace.WriteLine(cMyClass & "IdentifySoftwareViaWeb Must have internet connection")
                Exit Sub
            End If

            ' The audit is saved and compressed once; the same compressed stream is rewound and
            ' re-uploaded with every section. m_MiniAuditDoc is released here, so a later run must
            ' audit again.
            Dim msMiniAudit As New MemoryStream
            m_MiniAuditDoc.Save(msMiniAudit)
            m_MiniAuditDoc = Nothing
            msMiniAudit.Seek(0, SeekOrigin.Begin)
            Dim Cod As New LZW.Codec
            msMiniAudit = Cod.CompressMemoryStream(msMiniAudit)

            ' We only need to look at the non-ignored entries in Win32FilesFound.

            Call UpdatePAID()
            ' Order the results set so that we only bother to look at non-identical matches
            SQL = "SELECT DISTINCT " & _
                  "Win32FilesFound.Win32FilesFoundFileName, " & _
                  "Win32FilesFound.Win32FilesFoundSize, " & _
                  "Win32FilesFound.Win32FilesFoundMagic, " & _
                  "Win32FilesFound.Win32FilesFoundCompanyName, " & _
                  "Win32FilesFound.Win32FilesFoundInternalName, " & _
                  "Win32FilesFound.Win32FilesFoundOriginalName, " & _
                  "Win32FilesFound.Win32FilesFoundProductName, " & _
                  "Win32FilesFound.Win32FilesFoundProductVersion, " _
                 & "Win32FilesFound.Win32FilesFoundFilePath " & _
                  "FROM Asset, Win32FilesFound WHERE " & _
                  "(((Win32FilesFound.Win32FilesFoundCommon)=0) AND " & _
                  "((Win32FilesFound.Win32FilesFoundPAID)=0) AND " & _
                  "((Win32FilesFound.Win32FilesFoundFileName) LIKE '%.EXE') AND " & _
                  "((Asset.AID)=[Win32FilesFound].[AID])) " & _
                  "ORDER BY Win32FilesFound.Win32FilesFoundFileName, " & _
                  "Win32FilesFound.Win32FilesFoundSize, " & _
                  "Win32FilesFound.Win32FilesFoundMagic;"

            ' The query runs after UpdatePAID, so files already matched to a known signature (PAID
            ' non-zero) are excluded, as are common files; only names ending in .EXE that belong
            ' to an asset present in Asset are taken. Sorting by name, size and magic puts rows
            ' for the same file next to each other for the skip test below.
            Trace.WriteLine(cMyClass & "IdentifySoftwareViaWeb Start main query")

            db.FillDataTable(SQL, dt)

            Trace.WriteLine(cMyClass & "IdentifySoftwareViaWeb ToDo " & dt.Rows.Count)

            ' MaxPerSection starts as the smaller of the row count and cMaxFilesPerUpload; with 7
            ' rows it is 7, so the section fills in the loop only when none of them is skipped.
            Dim FilesRemaining As Integer = dt.Rows.Count
            MaxPerSection = FilesRemaining
            If MaxPerSection > cMaxFilesPerUpload Then MaxPerSection = cMaxFilesPerUpload
            LastFileNameStr = ""
            LastFileSizeInt = 0
            LastMagicInt = 0
            NewCount = 0
            SectionCount = 0
            SkipCount = 0
            FailedSend = False
            SetProgress(0)
            ' The progress maximum is the row count, and each row, whether added or skipped,
            ' advances the bar by one.
            SetProgressMaximum(dt.Rows.Count)
            SetCount(txtTotalToResolve, dt.Rows.Count)
            SetCount(txtResolvedSoFar, m_Count)
            ' With no rows the run ends here, and no manual records are sent either.
            If dt.Rows.Count = 0 Then
                SetStatus(m_panel2, "No software needs resolving")
                Exit Sub
            End If

            For Each row As DataRow In dt.Rows

                ' Checked for each row, so a stop takes effect between rows and the partly filled
                ' section is not sent.
                If m_StopResolve = True Then
                    SetStatus(m_panel2, "Stop requested")
                    Trace.WriteLine(cMyClass & "IdentifySoftwareViaWeb Stop requested")
                    Exit Sub
                End If

                ' A new document is started at the first row and after each send, which resets doc
                ' to Nothing.
                If doc Is Nothing Then
                    doc = New XmlDocument
                    root = AddDocHeader(doc)
                End If

                '--------------------------------------------
                ' Get the column values
                '--------------------------------------------
                If row.IsNull(0) = True Then
                    ' Null columns become empty text or zero, so every Software element carries
                    ' all nine children.
                    FileName = ""
                Else
                    FileName = row.Item(0)
                End If

                If row.IsNull(1) = True Then
                    Size = 0
                Else
                    Size = row.Item(1)
                End If

                If row.IsNull(2) = True Then
                    Magic = 0
                Else
                    Magic = row.Item(2)
                End If

                If row.IsNull(3) = True Then
                    CompanyName = ""
                Else
                    CompanyName = row.Item(3)
                End If

                If row.IsNull(4) = True Then
                    InternalName = ""
                Else
                    InternalName = row.Item(4)
                End If

                If row.IsNull(5) = True Then
                    OriginalName = ""
                Else
                    OriginalName = row.Item(5)
                End If

                If row.IsNull(6) = True Then
                    ProductName = ""
                Else
                    ProductName = row.Item(6)
                End If

                If row.IsNull(7) = True Then
                    ProductVersion = ""
                Else
                    ProductVersion = row.Item(7)
                End If

                If row.IsNull(8) = True Then
                    FilePath = ""
                Else
                    FilePath = row.Item(8)
                End If

                '-------------------------------------------------------------
                ' Check if the file changed from the last one processed
                '-------------------------------------------------------------
                If LastFileNameStr <> FileName Or LastFileSizeInt <> Size Or _
                   LastMagicInt <> Magic Then
                    ' It did, so we add to the xml
                    AddDocElement(doc, root, FileName, Size, Magic, CompanyName, InternalName, OriginalName, ProductName, ProductVersion, FilePath)
                    ' Remember the key of the row just added. Only name, size and magic decide
                    ' sameness, while the query is DISTINCT over all nine columns, so one file
                    ' found at path X and path Y gives two rows: the first is added and the second
                    ' is counted in SkipCount.
                    LastFileNameStr = FileName
                    LastFileSizeInt = Size
                    LastMagicInt = Magic
                    ' NewCount counts entries added over the whole run, and SectionCount only
                    ' those in the current document.
                    NewCount += 1
                    SectionCount += 1
                Else
                    ' It did not, so skip it
                    Trace.WriteLine(cMyClass & "IdentifySoftwareViaWeb Same, skipping")
                    SkipCount += 1
                End If
                ' Does this section need sending yet
                If SectionCount >= MaxPerSection Then

                    ' A section is sent as soon as it holds MaxPerSection distinct entries; with
                    ' 250 distinct rows and a limit of 100 that happens after rows 100 and 200,
                    ' and the last 50 go in the send after the loop.
                    SectionCount = 0
                    msMiniAudit.Seek(0, SeekOrigin.Begin)

                    ' A failed section stops further sections and, through FailedSend, the manual
                    ' upload as well.
                    If SendSectionToBeResolved(msMiniAudit, doc) = False Then
                        FailedSend = True
                        Trace.WriteLine(cMyClass & "IdentifySoftwareViaWeb Failed")
                        Exit For
                    End If
                    doc = Nothing
                    root = Nothing

                    FilesRemaining = FilesRemaining - SectionCount
                    MaxPerSection = FilesRemaining
                    If MaxPerSection > cMaxFilesPerUpload Then MaxPerSection = cMaxFilesPerUpload
                End If
                ' Progress counts rows seen, so it reaches the row count even when many rows are
                ' skipped.
                SetProgress(NewCount + SkipCount)
                ' Sleep(0) gives the rest of the time slice to other threads between rows.
                System.Threading.Thread.Sleep(0)
            Next

            ' Entries left after the last full section, such as the final 50 of 250, or all of
            ' them when the distinct count never reached the limit, go in one more send.
            If SectionCount > 0 Then
                msMiniAudit.Seek(0, SeekOrigin.Begin)
                SendSectionToBeResolved(msMiniAudit, doc)
                doc = Nothing
                root = Nothing
                FilesRemaining = FilesRemaining - SectionCount
            End If
            SetStatus(m_panel2, "Complete")

            ' Manual records are uploaded only when no section send failed earlier in this run.
            If FailedSend = False Then
                Trace.WriteLine(cMyClass & "IdentifySoftwareViaWeb Manual resolve")

                ' Now get manually resolved software that has not been downloaded
                doc = New XmlDocument
                root = AddManDocHeader(doc)

                ' Selects manually resolved, identifying signatures not yet sent (ManPacSent = 0),
                ' joined to their package; the package name and file name are passed through
                ' EnDeCrypt below before going into the XML.
                SQL = "SELECT DISTINCT " & _
                      "SWPackage.Company, " & _
                      "SWPackage.CryPackage, " & _
                      "SWPackage.MajorVersion, " & _
                      "SWPackage.MinorVersion, " & _
                      "SWSignatureData.Identifying, " & _
                      "SWSignatureData.FileName, " & _
                      "SWSignatureData.[Size], " & _
                      "SWSignatureData.Magic, " & _
                      "SWSignatureData.CompanyName, " & _
                      "SWSignatureData.InternalName, " & _
                      "SWSignatureData.OriginalFileName, " & _
                      "SWSignatureData.ProductName, " & _
                      "SWSignatureData.ProductVersion, " & _
                      "SWSignatureData.FilePath " & _
                      "FROM SWPackage INNER JOIN SWSignatureData ON " & _
                      "SWPackage.AID = SWSignatureData.AID " & _
                      "WHERE (((SWSignatureData.ManResolveFlag)=1) AND " & _
                      "((SWSignatureData.Identifying)=1) AND " & _
                      "((SWSignatureData.ManPacSent)=0));"

                Trace.WriteLine(cMyClass & "IdentifySoftwareViaWeb Start main query")

                dt = New DataTable
                db.FillDataTable(SQL, dt)

                Trace.WriteLine(cMyClass & "IdentifySoftwareViaWeb ToDo " & dt.Rows.Count)

                ' All manual rows go into one document with no size limit, and it is sent only
                ' when there is at least one row.
                If dt.Rows.Count > 0 Then

                    For Each row As DataRow In dt.Rows

                        '--------------------------------------------
                        ' Get the column values
                        '--------------------------------------------
                        If row.IsNull(0) = True Then
                            Manufacturer = ""
                        Else
                            Manufacturer = row.Item(0)
                        End If

                        If row.IsNull(1) = True Then
                            Package = ""
                        Else
                            Package = (EnDeCrypt(row.Item(1)))
                        End If

                        If row.IsNull(2) = True Then
                            MajorVersion = ""
                        Else
                            MajorVersion = row.Item(2)
                        End If

                        If row.IsNull(3) = True Then
                            MinorVersion = ""
                        Else
                            MinorVersion = row.Item(3)
                        End If

                        If row.IsNull(4) = True Then
                            Identifying = 0
                        Else
                            ' Given the WHERE clause, Identifying is 1 for every row this query
                            ' returns.
                            Identifying = row.Item(4)
                        End If

                        If row.IsNull(5) = True Then
                            FileName = ""
                        Else
                            FileName = (EnDeCrypt(row.Item(5)))
                        End If

                        If row.IsNull(6) = True Then
                            Size = 0
                        Else
                            Size = row.Item(6)
                        End If

                        If row.IsNull(7) = True Then
                            Magic = 0
                        Else
                            Magic = row.Item(7)
                        End If

                        If row.IsNull(8) = True Then
                            CompanyName = ""
                        Else
                            CompanyName = row.Item(8)
                        End If

                        If row.IsNull(9) = True Then
                            InternalName = ""
                        Else
                            InternalName = row.Item(9)
                        End If

                        If row.IsNull(10) = True Then
                            OriginalName = ""
                        Else
                            OriginalName = row.Item(10)
                        End If

                        If row.IsNull(11) = True Then
                            ProductName = ""
                        Else
                            ProductName = row.Item(11)
                        End If

                        If row.IsNull(12) = True Then
                            ProductVersion = ""
                        Else
                            ProductVersion = row.Item(12)
                        End If

                        If row.IsNull(13) = True Then
                            FilePath = ""
                        Else
                            FilePath = row.Item(13)
                        End If

                        AddManDocElement(doc, root, Manufacturer, Package, MajorVersion, MinorVersion, Identifying, FileName, Size, Magic, CompanyName, InternalName, OriginalName, ProductName, ProductVersion, FilePath)

                    Next

                    Call SendManualSection(doc)
                End If
            End If

        Catch ex As Exception
            Call LogError(cMyClass & "IdentifySoftwareViaWeb", ex, False)
        End Try
    End Sub
    '-------------------------------------------------------------------------------
    ' Function:  SendSectionToBeResolved() As Boolean
    ' Desc: Sends a file of unknown software to the web site for resolving. Reads
    '       the response back from the web site. Downloads the returned data.
    '       Parses the data and updates the database
    '
    ' Parms: ms : Memory stream for audit file to be sent
    '
    ' Returns: False if failed to resolve any software
    '-------------------------------------------------------------------------------
    Function SendSectionToBeResolved(ByRef msMiniAudit As MemoryStream, ByRef doc As XmlDocument) As Boolean
        ' Each attempt runs four steps: upload the section, upload the audit, ask resolver.asp to
        ' match them, then download and parse the answer. A failure in any of the first three
        ' steps or in the download moves on to the next attempt, up to 3; a ParseResults failure
        ' returns False at once without retrying.
        Dim RetryCount As Integer
        Dim Success As Boolean = False
        Try

            ' The section document is saved and compressed once, outside the loop; both streams
            ' are rewound before each upload because UpLoadFile reads from the current position.
            Dim msUnResolved As New MemoryStream
            doc.Save(msUnResolved)
            msUnResolved.Seek(0, SeekOrigin.Begin)
            Dim Cod As New LZW.Codec
            msUnResolved = Cod.CompressMemoryStream(msUnResolved)

            While RetryCount < 3

                Dim UnResolvedRef As String = Nothing
                Dim AuditFileRef As String = Nothing
                Dim ResultRef As String = Nothing

                ' A stop leaves the loop with RetryCount below 3, so the function returns True and
                ' the caller's next per-row check ends the run.
                If m_StopResolve = True Then
                    ' User requested stop
                    Trace.WriteLine(cMyClass & "SendSectionToBeResolved Stop requested")
                    Exit While
                End If

                msUnResolved.Seek(0, SeekOrigin.Begin)
                If UpLoadFile(msUnResolved, UnResolvedRef) Then
                    msMiniAudit.Seek(0, SeekOrigin.Begin)
                    If UpLoadFile(msMiniAudit, AuditFileRef) Then
                        ' Connect to web server
                        If ResolveSW(UnResolvedRef, AuditFileRef, ResultRef) Then
                            ' Download results
                            Dim docResult As XmlDocument = Nothing
                            If DownLoadResults(ResultRef, docResult) Then
                                ' Decode the results back into the database
                                If ParseResults(docResult, False) = True Then
                                    Exit While
                                Else
                                    Trace.WriteLine(cMyClass & "SendSectionToBeResolved ParseResults failed")
                                    Exit Function
                                End If
                            End If
                        End If
                    End If
                End If

                RetryCount += 1
            End While

            ' Three failed attempts return False, which makes IdentifySoftwareViaWeb set
            ' FailedSend and stop.
            If RetryCount >= 3 Then
                Trace.WriteLine(cMyClass & "SendSectionToBeResolved Failed")
                Exit Function
            End If

            Success = True

        Catch ex As Exception
            Call LogError(cMyClass & "SendSectionToBeResolved", ex, False)
        End Try

        Return (Success)

    End Function
    '-------------------------------------------------------------------------------
    ' Function:  SendManualSection() As Boolean
    ' Desc: Sends a list of manually resolved software to be recorded on the web
    '       site. Reads the response back from the web site.
    ' Parms: doc : xml document with manually resolved software records
    ' Returns: False if failed to record manaully resolved software
    '-------------------------------------------------------------------------------
    Function SendManualSection(ByRef doc As XmlDocument) As Boolean
        ' Compresses the manual document and uploads it once, then asks manresolver.asp to take it
        ' by reference. Success is set whenever no exception occurs, so the outcome of UpLoadFile
        ' and ManualSW does not change the return value.
        Dim Success As Boolean = False
        Try

            Dim ms As New MemoryStream
            doc.Save(ms)
            ms.Seek(0, SeekOrigin.Begin)
            Dim Cod As New LZW.Codec
            ms = Cod.CompressMemoryStream(ms)
            ms.Seek(0, SeekOrigin.Begin)

            Dim LoadRef As String = Nothing
            If UpLoadFile(ms, LoadRef) Then
                ' Insert manual resolve

                If ManualSW(LoadRef) = False Then

                    Trace.WriteLine(cMyClass & "SendManualSection Manual resolve failed")

                End If

            End If

            Success = True

        Catch ex As Exception
            Call LogError(cMyClass & "SendManualSection", ex, False)
        End Try

        Return (Success)

    End Function
    '-------------------------------------------------------------------------------
    ' Function:  ParseResults() As Boolean
    ' Desc: Parses records of resolved software
    ' Parms: docResult : XML document with results
    '        UseProgressBar : True if progress to be displayed
    ' Returns: False if failed to record any resolved software
    '-------------------------------------------------------------------------------
    Private Function ParseResults(ByRef doc As XmlDocument, ByVal UseProgressBar As Boolean) As Boolean
        ' Walks every Software child of a MatchedSoftware root, fills eight fields from its child
        ' elements by tag name, and writes each record through UpdateSWRecord; unknown tags are
        ' ignored and missing ones keep their defaults. It returns False on a stop or an
        ' exception, such as a badly formed document or a non-numeric FileSize or FileMagic, which
        ' fails the implicit Integer conversion.
        Dim CurrentChild As XmlNode
        Dim ItemChild As XmlNode
        Dim Result As Boolean = False
        Dim Count As Integer = 0
        Dim NodeName As String
        Dim Manufacturer As String
        Dim MajorVersion As String
        Dim MinorVersion As String
        Dim Package As String
        Dim Identifying As Integer
        Dim FileName As String
        Dim Size As Integer
        Dim Magic As Integer
        Dim TempStr As String
        Dim Nodes As XmlNodeList

        Trace.WriteLine(cMyClass & "ParseResults")

        Try

            ' The path is relative to the document node, so the root must be named
            ' MatchedSoftware; any other root gives zero nodes, and the function returns True with
            ' no records.
            Nodes = doc.SelectNodes("MatchedSoftware/Software")
            SetStatus(m_panel2, "Parsing results")
            ' Progress is driven here only for a file load; during a web run the bar and total
            ' belong to IdentifySoftwareViaWeb.
            If UseProgressBar Then
                SetProgress(0)
                SetProgressMaximum(Nodes.Count)
                SetCount(txtTotalToResolve, Nodes.Count)
            End If

            For Each CurrentChild In Nodes

                If m_StopResolve = True Then
                    ' User requested stop
                    Trace.WriteLine(cMyClass & "ParseResults Stop requested")
                    ' Exit Try skips Result = True, so a stop returns False, and in
                    ' SendSectionToBeResolved that ends the section with False.
                    Exit Try
                End If

                ' Init defaults
                Manufacturer = ""
                Package = ""
                MajorVersion = ""
                MinorVersion = ""
                Identifying = 0
                FileName = ""
                Size = 0
                Magic = 0

                For Each ItemChild In CurrentChild

                    NodeName = ItemChild.Name

                    Select Case NodeName
                        Case "Manufacturer"
                            ' Single quotes are doubled because these values end up inside quoted
                            ' SQL literals in UpdateSWRecord.
                            Manufacturer = GetNodeValue(ItemChild).Replace("'", "''")

                        Case "Package"
                            Package = GetNodeValue(ItemChild).Replace("'", "''")

                        Case "MajorVersion"
                            MajorVersion = GetNodeValue(ItemChild).Replace("'", "''")

                        Case "MinorVersion"
                            MinorVersion = GetNodeValue(ItemChild).Replace("'", "''")

                        Case "Identifying"
                            TempStr = GetNodeValue(ItemChild)

                            ' The test is case-insensitive, so "true" or "True" gives 1 and
                            ' anything else, including empty text, gives 0.
                            If TempStr Is Nothing = False AndAlso TempStr.ToUpper() = "TRUE" Then
                                Identifying = 1
                            Else
                                Identifying = 0
                            End If

                        Case "FileName"
                            FileName = GetNodeValue(ItemChild).Replace("'", "''")

                        Case "FileSize"
                            ' Implicit String to Integer conversion: "1024" gives 1024, while
                            ' empty or non-numeric text throws and ends the parse through the
                            ' Catch.
                            Size = GetNodeValue(ItemChild)

                        Case "FileMagic"
                            Magic = GetNodeValue(ItemChild)

                    End Select

                Next

                ' The count goes up before the database write, so a record whose write fails is
                ' still counted and shown.
                m_Count += 1
                SetCount(txtResolvedSoFar, m_Count)
                If UpdateSWRecord(Manufacturer, Package, MajorVersion, MinorVersion, Identifying, _
                                  FileName, Size, Magic) = False Then
                    Trace.WriteLine(cMyClass & "ParseResults Failed to Add SW Record")
                    ' A failed write ends the loop, leaving later nodes unwritten; the function
                    ' then goes on to set Result.
                    Exit For
                Else
                    Count = Count + 1
                    If UseProgressBar Then
                        SetProgress(Count)
                    End If
                End If
            Next

            Result = True

        Catch ex As Exception
            Trace.WriteLine(cMyClass & "ParseResults Err " & ex.Message)
            ' Happens if file is badly formed. Log error then give up
            ' Log the error
            Trace.WriteLine(cMyClass & "ParseResults File format error")
        End Try

        Trace.WriteLine(cMyClass & "ParseResults" & Result & " Records " & Count)

        Return (Result)

    End Function

    ''' <summary>
    ''' Returns the value of the first direct text child, or an empty string when there is none, as
    ''' with an empty element like &lt;FileSize/&gt;; nested elements and CDATA sections are not
    ''' read.
    ''' </summary>
    Private Function GetNodeValue(ByVal bn As XmlNode) As String
        Dim Res As String = ""
        For Each node As XmlNode In bn
            If node.Name = "#text" Then
                Res = node.Value
                Exit For
            End If
        Next
        Return Res
    End Function
    '-------------------------------------------------------------------------------
    ' Function:  UpdateSWRecord() As Boolean
    ' Desc: Update the database with the identified software
    ' Parms: Manufacturer : name of manufacturer
    '        Package : name of package
    '        MajorVersion : package major version
    '        MinorVersion : package minor version
    '        Identifying : true if this identifies the package
    '        FileName : the file name
    '        FileSize : file size
    '        FileMagic : magic number
    ' Returns: False if faield to record the software
    '-------------------------------------------------------------------------------
    Private Function UpdateSWRecord(ByRef Manufacturer As String, ByRef Package As String, _
                                    ByRef MajorVersion As String, ByRef MinorVersion As String, _
                                    ByRef Identifying As Integer, ByRef FileName As String, _
                                    ByRef FileSize As Integer, ByRef FileMagic As Integer) As Boolean
        ' Finds or creates the SWPackage row for the package name (passed through EnDeCrypt) and
        ' version pair, then adds a signature row for the file under that package's AID. It
        ' returns False only when no AID can be found even after the insert, or on an exception
        ' other than an OleDb error from the signature insert.
        Dim Result As Boolean = False

        Try

            Trace.WriteLine(cMyClass & "UpdateSWRecord Found match for '" & FileName & "' " & FileSize & " " & FileMagic)

            ' Enure we have a SW package entry
            Dim AID As String
            Dim InsertSQL, FileInsertSQL, SelectSQL As String

            ' See if we need to add the SW entry
            SelectSQL = "SELECT AID FROM SWPackage WHERE (((SWPackage.CryPackage)='" & _
                                    EnDeCrypt(Package).Replace("'", "''") & _
                                    "') AND ((SWPackage.MajorVersion)='" & _
                                    MajorVersion & _
                                    "') AND ((SWPackage.MinorVersion)='" & _
                                    MinorVersion & "'));"

            ' Insert SW Package master
            InsertSQL = "INSERT INTO SWPackage " & _
                   "(Company,CryPackage,MajorVersion,MinorVersion)" & _
                   "VALUES ('" & _
                   Manufacturer & "', '" & _
                   EnDeCrypt(Package).Replace("'", "''") & "', '" & _
                   MajorVersion & "', '" & _
                   MinorVersion & "');"


            ' Select first, insert only when the package is missing, then select again to read the
            ' new AID; Nothing from the select means no matching row.
            AID = db.ExecuteScalar(SelectSQL)
            If AID Is Nothing Then
                db.ExecuteNonQuery(InsertSQL)
                AID = db.ExecuteScalar(SelectSQL)
            End If

            If AID Is Nothing = True Then
                Trace.WriteLine(cMyClass & "UpdateSWRecord Failed to add SWPackage !!")
                Exit Function
            End If

            ' Add the Win32file record
            FileInsertSQL = "INSERT INTO SWSignatureData([AID],[FileName],[Magic],[Size],[Identifying])" & _
                                       "VALUES (" & AID & ",'" & EnDeCrypt(FileName).Replace("'", "''") & _
                                       "','" & CStr(FileMagic) & _
                                       "','" & CStr(FileSize) & _
                                       "'," & CStr(Identifying) & _
                                       ");"
            Try
                ' An OleDb error on this insert is traced and the record still counts as written,
                ' so one rejected signature row does not stop ParseResults.
                db.ExecuteNonQuery(FileInsertSQL)
            Catch ex As OleDb.OleDbException
                Trace.WriteLine(cMyClass & "UpdateSWRecord Err " & ex.Message)
            End Try

            Result = True

        Catch ex As Exception
            Call LogError(cMyClass & "UpdateSWRecord", ex, False)
        End Try

        Return (Result)
    End Function
    ''' <summary>
    ''' For every row in SWSignatureData, sets Win32FilesFoundPAID to that signature's AID on each
    ''' Win32FilesFound row with the same file name (after EnDeCrypt), size and magic. This is what
    ''' makes IdentifySoftwareViaWeb's query, which needs PAID = 0, leave out files the database
    ''' already knows. It returns True only when every row was processed.
    ''' </summary>
    Private Function UpdatePAID() As Boolean
        Trace.WriteLine(cMyClass & "UpdatePAID")
        Dim dtTickles As DataTable
        Dim NumToCheck As Integer = 0
        Dim Row As DataRow
        Dim Result As Boolean = False
        Dim SQL As String
        Dim AID As String
        Dim FileName As String
        Dim Size, Magic As Integer
        Dim LoopCount As Integer

        dtTickles = New DataTable

        Try

            ' The count only sets the progress maximum; the rows themselves come from the second
            ' query.
            SQL = "SELECT COUNT(*) FROM SWSignatureData"

            ' How many are there ?
            NumToCheck = db.ExecuteScalar(SQL)
            Trace.WriteLine(cMyClass & "UpdatePAID NumToCheck = " & NumToCheck)

            SetStatus(m_panel2, "Forming list of items to resolve")

            SetProgress(0)
            SetProgressMaximum(NumToCheck)

            SQL = "SELECT [AID],[FileName],[Size],[Magic] FROM SWSignatureData"

            '--------------------------------------------
            ' Find some software on which we have a tickle
            '--------------------------------------------
            db.FillDataTable(SQL, dtTickles)

            LoopCount = 0

            For Each Row In dtTickles.Rows

                ' A Null in AID, size or magic fails its conversion and ends the whole pass
                ' through the Catch.
                AID = Row.Item(0)
                FileName = EnDeCrypt(Row.Item(1)).Replace("'", "''")
                Size = Row.Item(2)
                Magic = Row.Item(3)

                ' For example, a signature row with AID 12, size 2048 and magic 99 sets PAID to 12
                ' on every found file of that name with that size and magic; quotes in the name
                ' were doubled above for the literal.
                SQL = "UPDATE Win32FilesFound SET Win32FilesFoundPAID = " & AID & " WHERE Win32FilesFoundFileName = '" & FileName & "' AND Win32FilesFoundSize = " & CStr(Size) & " AND Win32FilesFoundMagic = " & CStr(Magic) & ";"

                db.ExecuteNonQuery(SQL)

                ' Loop updating the progress bar
                LoopCount += 1
                SetProgress(LoopCount)

            Next

            Result = True

        Catch ex As Exception
            Call LogError(cMyClass & "UpdatePAID", ex, False)
        End Try

        Return Result
    End Function

    '-------------------------------------------------------------------------------
    ' Function:  DownLoadResults() As Boolean
    ' Desc: Downloads a file of results from the server
    ' Parms: docResult : the XML document with the results
    ' Returns: False if failed to downlod results
    '-------------------------------------------------------------------------------
    Private Function DownLoadResults(ByVal LoadRef As String, ByRef docResult As XmlDocument) As Boolean
        ' Fetches the result document by GET from the configured site under console/xml/ plus the
        ' reference returned by ResolveSW, reads the whole body as text and parses it. Any web or
        ' XML error returns False; docResult is replaced before LoadXml, so on a parse error it
        ' holds an empty document.
        Dim Result As Boolean = False

        Try
            Trace.WriteLine(cMyClass & "DownLoadResults " & LoadRef)

            SetStatus(m_panel2, "Getting master dictionary response")

            Dim myRequest As HttpWebRequest = _
            DirectCast(WebRequest.Create(My.Settings.AuditConsole_WebSite & "console/xml/" & LoadRef), HttpWebRequest)
            myRequest.Method = "GET"
            myRequest.ContentType = "application/x-www-form-urlencoded"

            ' Connect to web server
            Dim myResponse As HttpWebResponse = DirectCast(myRequest.GetResponse(), HttpWebResponse)

            Dim s As Stream = myResponse.GetResponseStream()

            Dim reader As StreamReader = New StreamReader(s)
            Dim streamText As String = reader.ReadToEnd()
            reader.Close()
            s.Close()

            docResult = New XmlDocument
            docResult.LoadXml(streamText)

            Result = True

        Catch ex As WebException
            Trace.WriteLine(cMyClass & "DownLoadResults Err " & ex.Message)
        Catch ex As Exception
            Trace.WriteLine(cMyClass & "DownLoadResults Err " & ex.Message)
        End Try

        Return (Result)
    End Function

    Private Function UpLoadFile(ByRef ms As MemoryStream, ByRef LoadRef As String) As Boolean

        ' POSTs the stream's bytes as application/octet-stream to console/upload.asp and takes the
        ' response body as the reference for the stored file. A body longer than 20 characters is
        ' treated as an error message; LoadRef is reset to empty first, so a failure before the
        ' response leaves no reference from an earlier call.
        Dim Result As Boolean = False

        Try

            LoadRef = ""

            Trace.WriteLine(cMyClass & "UpLoadFile")

            If m_StopResolve = True Then
                ' User requested stop
                Trace.WriteLine(cMyClass & "UpLoadFile Stop requested")
                Exit Function
            End If

            SetStatus(m_panel2, "Sending request to master dictionary")

            ' Send file to the server to be resolved
            Dim myRequest As HttpWebRequest = _
            DirectCast(WebRequest.Create(My.Settings.AuditConsole_WebSite & "console/upload.asp"), HttpWebRequest)
            myRequest.Method = "POST"
            myRequest.ContentType = "application/octet-stream"

            Dim byteData As Byte()
            ' The buffer is sized to the full length while the read starts at the current
            ' position, which is why every caller rewinds the stream before calling.
            byteData = New Byte(CInt(ms.Length) - 1) {}

            ' Copy contents from memory stream to a byte array
            ms.Read(byteData, 0, CInt(ms.Length))

            ' Write the file
            myRequest.ContentLength = byteData.Length
            Dim postReqStream As Stream = myRequest.GetRequestStream()
            postReqStream.Write(byteData, 0, byteData.Length)
            postReqStream.Close()

            ' Connect to web server
            Dim myResponse As HttpWebResponse = DirectCast(myRequest.GetResponse(), HttpWebResponse)

            Dim s As Stream = myResponse.GetResponseStream()

            Dim reader As StreamReader = New StreamReader(s)
            Dim streamText As String = reader.ReadToEnd()
            reader.Close()
            s.Close()

            ' A reference of, say, 12 characters is accepted, while a 300 character error page is
            ' traced and gives False.
            If streamText.Length > 20 Then
                Trace.WriteLine(cMyClass & "UpLoadFile Err ->" & vbCrLf & streamText & vbCrLf)
                Exit Function
            End If

            LoadRef = streamText
            ' Only a 200 status counts; error statuses already raise a WebException from
            ' GetResponse and end in the Catch.
            If myResponse.StatusCode = HttpStatusCode.OK Then Result = True

            Trace.WriteLine(cMyClass & "UpLoadFile Ref " & streamText)

        Catch ex As WebException
            Trace.WriteLine(cMyClass & "UpLoadFile Err " & ex.Message)
        Catch ex As Exception
            Trace.WriteLine(cMyClass & "UpLoadFile Err " & ex.Message)
        End Try

        Return (Result)

    End Function

    Private Function ResolveSW(ByVal UnResolvedRef As String, ByVal AuditFileRef As String, ByRef ResultRef As String) As Boolean
        ' Asks console/resolver.asp to match the uploaded section against the uploaded audit,
        ' sending both references as the form fields unresolved and inventory. A response body of
        ' 20 characters or fewer is the reference later given to DownLoadResults; a longer body is
        ' traced as an error and gives False.
        Dim Result As Boolean = False

        Try

            Trace.WriteLine(cMyClass & "ResolveSW " & UnResolvedRef & ", " & AuditFileRef)

            If m_StopResolve = True Then
                ' User requested stop
                Trace.WriteLine(cMyClass & "ResolveSW Stop requested")
                Exit Function
            End If

            SetStatus(m_panel2, "Master dictionary resolving request")

            ' Cleared before the request so a failed call does not hand back a reference from an
            ' earlier section.
            ResultRef = ""


            ' Now request he web server to resolve the software returning the results in a
            ' temporary text file which we then read
            Dim myRequest As HttpWebRequest = _
            DirectCast(WebRequest.Create(My.Settings.AuditConsole_WebSite & "console/resolver.asp"), HttpWebRequest)
            myRequest.Method = "POST"
            myRequest.ContentType = "application/x-www-form-urlencoded"

            ' Send the details
            Dim parameters As String = "unresolved=" & UnResolvedRef & "&" & _
                                       "inventory=" & AuditFileRef


            ' The form body is ASCII-encoded, and ContentLength is set from that byte count before
            ' the body is written.
            Dim byteArray As Byte() = Encoding.ASCII.GetBytes(parameters)

            ' Write the file
            myRequest.ContentLength = byteArray.Length
            Dim dataStream As Stream = myRequest.GetRequestStream()
            dataStream.Write(byteArray, 0, byteArray.Length)

            dataStream.Close()

            ' Connect to web server
            Dim myResponse As HttpWebResponse = DirectCast(myRequest.GetResponse(), HttpWebResponse)

            Dim s As Stream = myResponse.GetResponseStream()

            Dim reader As StreamReader = New StreamReader(s)
            Dim streamText As String = reader.ReadToEnd()
            reader.Close()
            dataStream.Close()

            If streamText.Length > 20 Then
                Trace.WriteLine(cMyClass & "ResolveSW Err ->" & vbCrLf & streamText & vbCrLf)
                Exit Function
            End If

            ResultRef = streamText

            Result = True

        Catch ex As WebException
            Trace.WriteLine(cMyClass & "ResolveSW Err " & ex.Message)
        Catch ex As Exception
            Trace.WriteLine(cMyClass & "ResolveSW Err " & ex.Message)
        End Try

        Return (Result)

    End Function

    Private Function ManualSW(ByVal ManualRef As String) As Boolean
        ' Posts the reference of the uploaded manual document as the form field ManRes to
        ' console/manresolver.asp; a body longer than 20 characters counts as failure, and the
        ' body is not used otherwise.
        Dim Result As Boolean = False

        Try

            Trace.WriteLine(cMyClass & "ManualSW " & ManualRef)

            If m_StopResolve = True Then
                ' User requested stop
                Trace.WriteLine(cMyClass & "ManualSW Stop requested")
                Exit Function
            End If

            SetStatus(m_panel2, "Manual resolve")

            ' Now request he web server to insert the manual SW entries
            Dim myRequest As HttpWebRequest = _
            DirectCast(WebRequest.Create(My.Settings.AuditConsole_WebSite & "console/manresolver.asp"), HttpWebRequest)
            myRequest.Method = "POST"
            myRequest.ContentType = "application/x-www-form-urlencoded"

            ' Send the details
            Dim parameters As String = "ManRes=" & ManualRef


            Dim byteArray As Byte() = Encoding.ASCII.GetBytes(parameters)

            ' Write the file
            myRequest.ContentLength = byteArray.Length
            Dim dataStream As Stream = myRequest.GetRequestStream()
            dataStream.Write(byteArray, 0, byteArray.Length)

            dataStream.Close()

            ' Connect to web server
            Dim myResponse As HttpWebResponse = DirectCast(myRequest.GetResponse(), HttpWebResponse)

            Dim s As Stream = myResponse.GetResponseStream()

            Dim reader As StreamReader = New StreamReader(s)
            Dim streamText As String = reader.ReadToEnd()
            reader.Close()
            dataStream.Close()

            If streamText.Length > 20 Then
                Trace.WriteLine(cMyClass & "ManualSW Err ->" & vbCrLf & streamText & vbCrLf)
                Exit Function
            End If

            Result = True

        Catch ex As WebException
            Trace.WriteLine(cMyClass & "ManualSW Err " & ex.Message)
        Catch ex As Exception
            Trace.WriteLine(cMyClass & "ManualSW Err " & ex.Message)
        End Try

        Return (Result)

    End Function

    ''' <summary>
    ''' Refreshes the buttons each time the dialog is activated, since the worker may have started
    ''' or finished a run while it was hidden.
    ''' </summary>
    Private Sub frmResolveSoftware_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Trace.WriteLine(cMyClass & "frmResolveSoftware_Activated")
        SetStartStopButtons()
    End Sub

    ' Help processing
    Private Sub frmResolveSoftware_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' F1 opens the help file named by UserSettings.HelpFileName; a failure to show it is
        ' logged, not raised.
        If e.KeyCode = Keys.F1 Then
            Try
                ' Show the help
                Help.ShowHelp(Me, UserSettings.HelpFileName)
            Catch ex As Exception
                Call LogError(cMyClass & "frmResolveSoftware_KeyDown", ex, False)
            End Try
        End If
    End Sub

End Class
