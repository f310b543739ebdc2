Option Explicit On 
Option Strict On

Imports System.IO
Imports System.Threading

Partial Public Class frmGenerateReport
    Private Const cMyClass As String = "frmGenerateReport."

    ''' <summary>
    ''' Raises StatChanged for progress and supplies Report; AssetToXMLComplete sets it to Nothing
    ''' once its result has been taken.
    ''' </summary>
    Private WithEvents m_AssetToXML As AssetToXML
    Private m_AssetToXMLThread As Thread

    ' property variables
    Private m_AID As Integer
    Private m_db As DBAccess
    ''' <summary>
    ''' Temporary XML file that AssetToXMLComplete reads back and feeds to the transform.
    ''' </summary>
    Private m_tmpXMLFile As String
    ''' <summary>
    ''' Output path handed to TransformXML for the generated HTML.
    ''' </summary>
    Private m_tmpHTMLFile As String
    ''' <summary>
    ''' Passed to TransformXML as its first argument.
    ''' </summary>
    Private m_applocation As String

    ''' <summary>
    ''' Set by Cancel; stops the OK result and the failure trace after the user cancels.
    ''' </summary>
    Private m_ThreadAbort As Boolean = False
    'delegate used for cross threading.
    Private Delegate Sub SetResultCodePlusHideInvode(ByVal Result As DialogResult)
    Private Delegate Sub UpdateAssetToXMLProgressInvoke(ByVal sender As Object, ByVal e As AssetToXMLEventArgs)

    ' property variable to store the report
    Private m_Report As String


    Public Property AID() As Integer
        Get
            Return m_AID
        End Get
        Set(ByVal Value As Integer)
            m_AID = Value
        End Set
    End Property

    Public Property db() As DBAccess
        Get
            Return m_db
        End Get
        Set(ByVal Value As DBAccess)
            m_db = Value
        End Set
    End Property

    Public Property tmpXMLFile() As String
        Get
            Return m_tmpXMLFile
        End Get
        Set(ByVal Value As String)
            m_tmpXMLFile = Value
        End Set
    End Property


    Public Property tmpHTMLFile() As String
        Get
            Return m_tmpHTMLFile
        End Get
        Set(ByVal Value As String)
            m_tmpHTMLFile = Value
        End Set
    End Property

    Public Property applocation() As String
        Get
            Return m_applocation
        End Get
        Set(ByVal Value As String)
            m_applocation = Value
        End Set
    End Property

    ''' <summary>
    ''' Copied from the generator on success; it is not assigned when generation fails or is
    ''' cancelled first.
    ''' </summary>
    Public ReadOnly Property Report() As String
        Get
            Return m_Report
        End Get
    End Property

    ''' <summary>
    ''' A False result from GenerateReport closes the dialog with Cancel; an exception also hides it
    ''' but is rethrown so the caller sees it.
    ''' </summary>
    Private Sub frmGenerateReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Trace.WriteLine("frmGenerateReport.frmGenerateReport_Load")
        Try

            If Not GenerateReport() Then
                Trace.WriteLine("frmGenerateReport.frmGenerateReport_Load GenerateReport failed")
                DialogResult = DialogResult.Cancel
                Me.Hide()
            End If

        Catch ex As Exception
            Trace.WriteLine("frmGenerateReport.frmGenerateReport_Load Exception '" & ex.Message & "'")
            DialogResult = DialogResult.Cancel
            Me.Hide()
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Starts AssetToXML.GenerateReportData for m_AID on its own thread. It writes the asset XML to
    ''' m_tmpXMLFile and ends in AssetToXMLComplete, which sets the dialog result. Returns False
    ''' only when the worker could not be started.
    ''' </summary>
    Private Function GenerateReport() As Boolean
        Trace.WriteLine("frmGenerateReport.GenerateReport AID " & m_AID)
        GenerateReport = False
        Try
            m_AssetToXML = New AssetToXML(m_db, m_AID, m_tmpXMLFile, AddressOf AssetToXMLComplete)

            m_AssetToXMLThread = New Thread(AddressOf m_AssetToXML.GenerateReportData)
            m_AssetToXMLThread.Name = "Asset To XML"
            m_AssetToXMLThread.Priority = ThreadPriority.BelowNormal
            m_AssetToXMLThread.Start()

            GenerateReport = True
        Catch ex As Exception
            Utils.LogError("frmGenerateReport.GenerateReport", ex, False)
        End Try
    End Function

    ''' <summary>
    ''' The designer also makes this the form's CancelButton, so Esc triggers it. Both flags are set
    ''' so the generator and the completion callback each see the cancel.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Trace.WriteLine("frmGenerateReport.btnCancel_Click")
        Try
            m_ThreadAbort = True
            Dim gen As AssetToXML = m_AssetToXML
            If gen IsNot Nothing Then
                gen.Abort = True
            End If
            btnCancel.Enabled = False
        Catch ex As Exception
            Utils.LogError("frmGenerateReport.btnCancel_Click", ex, False)
        End Try
    End Sub

    Private Sub SetResultCodePlusHide(ByVal Result As DialogResult)
        'thread safety.  Uses delegates to update form as things happen in thread.
        Try
            ' Invoke blocks until the UI thread has run the call, so the result is set before this
            ' thread goes on.
            If Me.InvokeRequired Then
                Dim d As New SetResultCodePlusHideInvode(AddressOf SetResultCodePlusHide)
                Me.Invoke(d, New Object() {Result})
            Else
                Me.DialogResult = Result
                Me.Hide()
            End If
        Catch ex As Exception
            Utils.LogError("frmGenerateReport.SetResultCodePlusHide", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Completion callback from AssetToXML. A non-empty Status ends with Cancel; otherwise the
    ''' report text is kept, the temporary XML is loaded into memory and transformed into the HTML
    ''' file, and OK is set unless the user cancelled meanwhile. An exception is logged and ends
    ''' with Cancel.
    ''' </summary>
    Private Sub AssetToXMLComplete(ByVal Status As String)
        Trace.WriteLine("frmGenerateReport.AssetToXMLComplete " & Status)

        Try
            Dim fi As StreamReader
            Dim fo As StreamWriter
            Dim xmlTransform As TransformXML


            If Status <> "" Then
                ' Status text is traced only when the user did not cancel.
                If Not m_ThreadAbort Then
                    Trace.WriteLine("frmGenerateReport.AssetToXMLComplete Failed to find AID '" & Status & "'")
                End If
                m_AssetToXML = Nothing
                SetResultCodePlusHide(DialogResult.Cancel)
                Exit Sub
            End If
            m_Report = m_AssetToXML.Report
            m_AssetToXML = Nothing

            ' set up file for read by Transform
            Dim m_iStream As New MemoryStream
            ' Copies the whole XML file into memory and flushes the writer so every byte is in
            ' m_iStream before TransformXML reads it.
            fo = New StreamWriter(m_iStream)
            fi = New StreamReader(m_tmpXMLFile)
            fo.Write(fi.ReadToEnd)
            fo.Flush()
            fi.Close()

            ' transform it
            xmlTransform = New TransformXML(m_applocation, m_iStream, Nothing, m_tmpHTMLFile)
            xmlTransform.Transform()

            ' A cancel that arrives during the transform skips the OK result.
            If m_ThreadAbort Then
                Exit Sub
            End If
            SetResultCodePlusHide(DialogResult.OK)
        Catch ex As Exception
            Utils.LogError("frmGenerateReport.AssetToXMLComplete", ex, False)
            SetResultCodePlusHide(DialogResult.Cancel)
        End Try

    End Sub

    ''' <summary>
    ''' Calls itself again through Invoke when it is raised off the UI thread, and only touches the
    ''' progress bar on the form's own thread.
    ''' </summary>
    Private Sub UpdateAssetToXMLProgress(ByVal sender As Object, ByVal e As AssetToXMLEventArgs)
        'Thread safety.  Uses delgate created above to call back to own form.


        Try
            If Me.InvokeRequired Then
                Dim d As New UpdateAssetToXMLProgressInvoke(AddressOf UpdateAssetToXMLProgress)
                Me.Invoke(d, New Object() {sender, e}) 'call this method but in the context of the orginal thread.
            Else
                ' Maximum goes first so Value stays within range: an event of 150 of 200 after a
                ' Maximum of 100 would otherwise fail on Value.
                ProgressBar1.Maximum = e.MaxProgress
                ProgressBar1.Value = e.Progress
            End If
        Catch ex As Exception
            Utils.LogError("frmGenerateReport.UpdateAssetToXMLProgress", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Forwards StatChanged to the thread-aware updater, since the event may arrive off the UI
    ''' thread.
    ''' </summary>
    Private Sub AssetToXMLProgress(ByVal sender As Object, ByVal e As AssetToXMLEventArgs) Handles m_AssetToXML.StatChanged
        UpdateAssetToXMLProgress(sender, e)
    End Sub

    ''' <summary>
    ''' KeyPreview is on in the designer, so F1 reaches the form even while the Cancel button has
    ''' focus.
    ''' </summary>
    Private Sub frmGenerateReport_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        'Display help on F1 
        If e.KeyCode = Keys.F1 Then
            Try
                Help.ShowHelp(Me, UserSettings.HelpFileName)
            Catch ex As Exception
                Utils.LogError("frmGenerateReport.frmGenerateReport_KeyDown", ex, False)
            End Try
        End If
    End Sub
End Class
