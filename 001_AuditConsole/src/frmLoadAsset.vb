Imports System.Threading
Imports System.Xml

Partial Public Class frmLoadAsset
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Prefix for the location names passed to LogError, so each logged error reads as
    ''' "frmLoadAsset." followed by the method name.
    ''' </summary>
    Const cMyClass As String = "frmLoadAsset."

    Public InvFileToLoad As String
    Public DocToLoad As XmlDocument
    ''' <summary>
    ''' One DBAccess belongs to each form: ThreadComplete commits or rolls it back, and the Closed
    ''' handler shuts it down.
    ''' </summary>
    Private m_db As New DBAccess
    ''' <summary>
    ''' Empty after a successful load; otherwise it holds the message explaining why the load did
    ''' not succeed. It is set in ThreadComplete.
    ''' </summary>
    Public Result As String

    Private m_FullFileAudit As Boolean
    ''' <summary>
    ''' Only the Cancel button sets this; ThreadComplete reads it to choose rollback over commit.
    ''' </summary>
    Private m_ThreadAbort As Boolean
    Private WithEvents m_LoadAsset As LoadAsset
    Private m_LoadAssetThread As Thread
    ''' <summary>
    ''' m_AID, m_AssetID and m_FullFileAudit are copied from m_LoadAsset only when the load ends
    ''' with an empty Result, so after a cancel or a failure they keep their default values.
    ''' </summary>
    Private m_AID As Int32
    Private m_AssetID As String
    Private m_hWnd As IntPtr

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region

    Public Property Main_hWnd() As IntPtr
        Get
            Return m_hWnd
        End Get
        Set(ByVal Value As IntPtr)
            m_hWnd = Value
        End Set
    End Property

    Public ReadOnly Property AID() As Int32
        Get
            Return m_AID
        End Get
    End Property

    Public ReadOnly Property AssetID() As String
        Get
            Return m_AssetID
        End Get
    End Property

    ''' <summary>
    ''' Returns 0 while no loader object exists, so callers may read it at any time.
    ''' </summary>
    Public ReadOnly Property AssetCount() As Int32
        Get
            If m_LoadAsset Is Nothing Then
                Return 0
            Else
                Return m_LoadAsset.AssetCount
            End If
        End Get
    End Property

    Public ReadOnly Property InErrorCount() As Int32
        Get
            If m_LoadAsset Is Nothing Then
                Return 0
            Else
                Return m_LoadAsset.InErrorCount
            End If
        End Get
    End Property

    Public ReadOnly Property FullFileAudit() As Boolean
        Get
            Return m_FullFileAudit
        End Get
    End Property

    ''' <summary>
    ''' False until a loader exists; after that it mirrors the loader's own flag.
    ''' </summary>
    Public ReadOnly Property LicenceLimitReached() As Boolean
        Get
            If Not m_LoadAsset Is Nothing Then
                If m_LoadAsset.LicenceLimitReached Then Return True
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' If DoLoad reports failure, the dialog ends at once with Cancel. An exception does the same
    ''' but is then rethrown to whoever called ShowDialog.
    ''' </summary>
    Private Sub frmLoadAsset_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Trace.WriteLine("frmLoadAsset.frmLoadAsset_Load")
        Try
            If Not DoLoad() Then
                Trace.WriteLine("frmLoadAsset.frmLoadAsset_Load DoLoad failed")
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Me.Hide()
            End If
        Catch ex As Exception
            Trace.WriteLine("frmLoadAsset.frmLoadAsset_Load Exception '" & ex.Message & "'")
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Hide()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Cancelling only raises flags; the rollback happens later in ThreadComplete. Disabling the
    ''' button first stops a second click. If m_LoadAsset is still Nothing, setting Abort throws,
    ''' and the error is logged with m_ThreadAbort already set.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Trace.WriteLine("frmLoadAsset.btnCancel_Click")
        Try
            btnCancel.Enabled = False
            m_ThreadAbort = True
            m_LoadAsset.Abort = True
        Catch ex As Exception
            LogError(cMyClass & "btnCancel_Click", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the user's database in a transaction that ThreadComplete commits or rolls back, then
    ''' loads DocToLoad, or the .inv file InvFileToLoad when no document is given, on a worker
    ''' thread. Returns False when the transaction cannot be started.
    ''' </summary>
    Private Function DoLoad() As Boolean
        Trace.WriteLine("frmLoadAsset.DoLoad")
        m_db.ConnectionString = UserSettings.DataBaseConnection
        If m_db.BeginTransaction().Length > 0 Then Return False
        If DocToLoad Is Nothing Then
            m_LoadAsset = New LoadAsset(AddressOf ThreadComplete, InvFileToLoad, m_db, m_hWnd)
            m_LoadAssetThread = New Thread(AddressOf m_LoadAsset.LoadINVFile)
        Else
            m_LoadAsset = New LoadAsset(AddressOf ThreadComplete, DocToLoad, m_db, m_hWnd)
            m_LoadAssetThread = New Thread(AddressOf m_LoadAsset.LoadFromXMLDoc)
        End If
        m_LoadAssetThread.Name = "Load Asset"
        m_LoadAssetThread.Start()
        Return True
    End Function

    Private Sub ThreadComplete()
        Trace.WriteLine("frmLoadAsset.ThreadComplete")
        ' The loader calls this on its own thread: the licence message is modal, so it runs on the UI
        ' thread (a dialog shown from the loader thread under Mono can wait forever).
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf ThreadComplete))
            Exit Sub
        End If
        ' Abort stays the result for both a cancel and a loader that reports a Result message;
        ' only the success branch changes it to OK.
        Dim ResultCode As DialogResult = DialogResult.Abort

        If m_ThreadAbort Then
            Result = "Audit canceled by user"
            m_db.RollBack()

        Else
            ' The commit happens before Result is examined, so a non-empty Result still returns
            ' Abort after the commit.
            m_db.Commit()
            ' The licence notice is modal and appears after the commit; the help page opens only
            ' when InternetOK returns True.
            If m_LoadAsset.LicenceLimitReached Then
                Trace.WriteLine("frmLoadAsset.ThreadComplete Licence limit reached")
                Dim fSM As New frmShowMessage
                fSM.Text = "galnoFen"
                fSM.Message = "Licence limit reached"
                fSM.ShowDialog(Me)
                Application.DoEvents()

                If InternetOK() Then
                    Dim oBS As New frmWebBrowser
                    oBS.AxWebBrowser1.Navigate("http://support.example/ics/support/default.asp?deptID=1808&task=knowledge&questionID=155")
                    oBS.WinSize = New Size(800, 700)
                    oBS.ShowDialog(Me)
                    oBS.Dispose()
                End If
            End If

            ' A non-empty Result from the loader is a failure message passed up unchanged. Only an
            ' empty one yields OK and publishes the asset identifiers.
            If m_LoadAsset.Result.Length > 0 Then
                Result = m_LoadAsset.Result
            Else
                Result = ""
                ResultCode = DialogResult.OK
                m_AID = m_LoadAsset.AID
                m_AssetID = m_LoadAsset.AssetID
                m_FullFileAudit = m_LoadAsset.FullFileAudit
            End If
        End If

        ' The result is routed through SetResultCodePlusHide so that setting it works from
        ' whichever thread finishes the load.
        SetResultCodePlusHide(ResultCode)

    End Sub

    Private Delegate Sub UpdateLoadAssetProgressInvoke(ByVal sender As Object, ByVal e As LoadAssetEventArgs)
    ''' <summary>
    ''' This runs on the loader's thread through StatChanged. Invoke re-enters this method on the UI
    ''' thread and blocks the loader until the labels and the bar are updated. Maximum is assigned
    ''' before Value, so the new progress is applied within the new range.
    ''' </summary>
    Private Sub UpdateLoadAssetProgress(ByVal sender As Object, ByVal e As LoadAssetEventArgs)
        Try
            If Me.InvokeRequired Then
                Dim d As New UpdateLoadAssetProgressInvoke(AddressOf UpdateLoadAssetProgress)
                Me.Invoke(d, New Object() {sender, e})
            Else
                lblAssetID.Text = e.AssetID
                lblAssetType.Text = e.AssetType
                lblSection.Text = e.Section
                lblItem.Text = e.Item
                ProgressBar1.Maximum = e.MaxProgress
                ProgressBar1.Value = e.Progress
            End If
        Catch ex As Exception
            LogError(cMyClass & "LoadAssetProgress", ex, False)
        End Try
    End Sub
    Private Sub LoadAssetProgress(ByVal sender As Object, ByVal e As LoadAssetEventArgs) Handles m_LoadAsset.StatChanged
        UpdateLoadAssetProgress(sender, e)
    End Sub

    ''' <summary>
    ''' KeyPreview is on, so F1 reaches this handler whichever control has focus.
    ''' </summary>
    Private Sub frmLoadAsset_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F1 Then
            Try
                Help.ShowHelp(Me, UserSettings.HelpFileName)
            Catch Ex As Exception
                LogError(cMyClass & "frmLoadAsset_KeyDown", Ex, False)
            End Try
        End If
    End Sub

    Private Delegate Sub SetResultCodePlusHideInvode(ByVal Result As DialogResult)
    ''' <summary>
    ''' This uses the same self-reinvoking pattern as UpdateLoadAssetProgress. Setting DialogResult
    ''' and hiding the form ends ShowDialog, and the caller can still read AID, AssetID and Result
    ''' afterwards.
    ''' </summary>
    Private Sub SetResultCodePlusHide(ByVal Result As DialogResult)
        Try
            If Me.InvokeRequired Then
                Dim d As New SetResultCodePlusHideInvode(AddressOf SetResultCodePlusHide)
                Me.Invoke(d, New Object() {Result})
            Else
                Me.DialogResult = Result
                Me.Hide()
            End If
        Catch ex As Exception
            LogError(cMyClass & "SetResultCodePlusHide", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' After the dialog closes, this shuts down the form's DBAccess and then pauses the UI thread
    ''' for one second.
    ''' </summary>
    Private Sub frmLoadAsset_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Try
            m_db.Shutdown()
            Thread.Sleep(1000)
        Catch ex As Exception
            LogError(cMyClass & "frmLoadAsset_Closed", ex, False)
        End Try
    End Sub

End Class
