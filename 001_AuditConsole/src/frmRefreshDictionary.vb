Partial Public Class frmRefreshDictionary
    Inherits System.Windows.Forms.Form

    Private Const cMyClass As String = "frmRefreshDictionary."

    Public db As DBAccess
    ''' <summary>
    ''' Stays unset on success; when DialogResult is Abort it holds either the fixed cancel message
    ''' or the worker's own Result text for the caller to read.
    ''' </summary>
    Public Result As String

    ''' <summary>
    ''' Set by Cancel on the UI thread and read in ThreadComplete; it wins over any Result text from
    ''' the worker.
    ''' </summary>
    Private m_ThreadAbort As Boolean
    ''' <summary>
    ''' WithEvents lets RefreshProgress handle its StatChanged event; its Abort flag and Result
    ''' string are how this form talks to the refresh.
    ''' </summary>
    Private WithEvents m_RefreshDictionary As RefreshDictionary
    Dim m_RefreshThread As Threading.Thread

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The refresh starts as soon as the form loads; a False from DoRefresh or an exception cancels
    ''' and hides the dialog, and the exception is then rethrown.
    ''' </summary>
    Private Sub frmRefreshDictionary_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Trace.WriteLine(cMyClass & "frmRefreshDictionary_Load")
        Try
            If DoRefresh() = False Then
                Trace.WriteLine(cMyClass & "frmRefreshDictionary_Load DoLoad failed")
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Me.Hide()
            End If
        Catch ex As Exception
            Trace.WriteLine(cMyClass & "frmRefreshDictionary_Load Exception '" & ex.Message & "'")
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Hide()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Cancel only asks the refresh to stop and disables the button so the request is sent once;
    ''' sleeping blocks the UI thread, so worker Invoke calls wait until the two seconds pass.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Trace.WriteLine(cMyClass & "btnCancel_Click")
        Try
            ' Tell thread to abort
            m_ThreadAbort = True
            m_RefreshDictionary.Abort = True
            ' Disable cancel button
            btnCancel.Enabled = False
            ' Give thread time to Abort
            Threading.Thread.Sleep(2000)
        Catch ex As Exception
            LogError(cMyClass & "btnCancel_Click", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Starts the refresh of db on a worker thread once the dialog shows; it ends in ThreadComplete.
    ''' Returns False when no database is open.
    ''' </summary>
    Private Function DoRefresh() As Boolean
        Trace.WriteLine(cMyClass & "DoRefresh")
        If Not db.IsDBOpen Then Return False
        m_RefreshDictionary = New RefreshDictionary(AddressOf ThreadComplete, db)
        m_RefreshThread = New Threading.Thread(AddressOf m_RefreshDictionary.Start)
        m_RefreshThread.Name = "Refresh Dictionary"
        ' Started once the dialog shows: under Mono, Load runs while the dialog's window is still being
        ' made, when InvokeRequired does not yet tell the worker's thread from the dialog's.
        AddHandler Shown, Sub() m_RefreshThread.Start()
        Return True
    End Function

    ''' <summary>
    ''' May run on the worker thread, so it re-invokes itself on the UI thread; there a user cancel
    ''' gives Abort with a fixed message, a non-empty worker Result gives Abort with that text, and
    ''' an empty one gives OK.
    ''' </summary>
    Private Sub ThreadComplete()
        Trace.WriteLine(cMyClass & "ThreadComplete")
        If Me.InvokeRequired Then
            Dim d As New ThreadCompleteInvoke(AddressOf ThreadComplete)
            Invoke(d)
        Else
            If m_ThreadAbort Then
                Result = "Audit canceled by user"
                Me.DialogResult = Windows.Forms.DialogResult.Abort
            Else
                If m_RefreshDictionary.Result.Length > 0 Then
                    Result = m_RefreshDictionary.Result
                    Me.DialogResult = Windows.Forms.DialogResult.Abort
                Else
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                End If
            End If
            Me.Hide()
        End If
    End Sub
    Private Delegate Sub ThreadCompleteInvoke()

    ''' <summary>
    ''' Re-invokes itself with the same arguments on the UI thread, then copies status text, maximum
    ''' and progress from the event; errors are logged, not rethrown.
    ''' </summary>
    Private Sub RefreshProgress(ByVal sender As Object, ByVal e As RefreshEventArgs) Handles m_RefreshDictionary.StatChanged
        Try
            If Me.InvokeRequired Then
                Dim d As New RefreshProgressInvoke(AddressOf RefreshProgress)
                Invoke(d, New Object() {sender, e})
            Else
                UltraStatusBar1.Text = e.CurrentStatus
                UltraProgressBar1.Maximum = e.MaxProgress
                UltraProgressBar1.Value = e.Progress
            End If
        Catch ex As Exception
            Const cProcName As String = cMyClass & "RefreshProgress"
            LogError(cProcName, ex)
        End Try
    End Sub
    Private Delegate Sub RefreshProgressInvoke(ByVal sender As Object, ByVal e As RefreshEventArgs)

    ''' <summary>
    ''' KeyPreview is on, so F1 reaches this handler even while the Cancel button has focus; a
    ''' failure to open help is only logged.
    ''' </summary>
    Private Sub frmRefreshDictionary_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
            Try
                Windows.Forms.Help.ShowHelp(Me, UserSettings.HelpFileName)
            Catch ex As Exception
                LogError(cMyClass & "frmRefreshDictionary_KeyDown", ex)
            End Try
        End If
    End Sub
End Class
