Imports System.Threading
Imports System.Net.Sockets
Imports System.Management
Imports System.Text.ASCIIEncoding
Imports System.Threading.Thread
Imports System.Data.SqlClient
Imports System.ComponentModel

Partial Public Class frmAudit

    Private Const cMyClass As String = "frmAudit."
    ''' <summary>
    ''' Audit engine whose StatChanged event drives the progress display; its Abort flag is set
    ''' on cancel, and its Result, AssetId and WMINotInstalled are read once the audit finishes.
    ''' </summary>
    Private WithEvents m_Audit As RemoteAudit
    Private m_AuditThread As Threading.Thread
    ''' <summary>
    ''' Set only by btnCancel_Click. ThreadComplete checks it first, so a canceled audit always
    ''' ends with Cancel and never reads the engine's outcome.
    ''' </summary>
    Private m_ThreadAbort As Boolean = False

    'these are public so asset/product wizards can access once audit is complete
    Public SystemName As String
    Public UserName As String
    Public Password As String
    Public XmlDoc As Xml.XmlDocument
    ''' <summary>
    ''' Filled only on cancel or when the engine reports a non-empty Result; on success it keeps
    ''' whatever value it had before.
    ''' </summary>
    Public Result As String

    ''' <summary>
    ''' Overwritten from the engine only when the audit finishes without a cancel; after a
    ''' cancel it keeps the value the caller set through AssetID.
    ''' </summary>
    Private m_AssetID As String
    Private m_WMINotInstalled As Boolean = False
    Private m_RegKeyToCollect As DataTable

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Property RegKeyToCollect() As DataTable
        Get
            Return m_RegKeyToCollect
        End Get
        Set(ByVal Value As DataTable)
            m_RegKeyToCollect = Value
        End Set
    End Property

    Public Property AssetID() As String
        Get
            Return m_AssetID
        End Get
        Set(ByVal Value As String)
            m_AssetID = Value
        End Set
    End Property

    Public ReadOnly Property WMINotInstalled() As Boolean
        Get
            Return m_WMINotInstalled
        End Get
    End Property

    ''' <summary>
    ''' The button is disabled so the cancel is requested only once. The form flag is set before
    ''' the engine's flag so that ThreadComplete still reports a cancel even if setting
    ''' m_Audit.Abort throws.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Trace.WriteLine("frmAudit.btnCancel_Click")
        Try
            btnCancel.Enabled = False
            m_ThreadAbort = True
            m_Audit.Abort = True
        Catch ex As Exception
            LogError("frmAudit.btnCancel_Click", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' The audit is started as soon as the form loads. Exceptions are logged and swallowed, so
    ''' a failed start leaves the form open.
    ''' </summary>
    Private Sub frmAudit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Trace.WriteLine("frmAudit.frmAudit_Load")
        Try
            DoAudit()
        Catch ex As Exception
            LogError("frmAudit.frmAudit_Load", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the audit engine on the caller's document and starts its WMI audit on a worker
    ''' thread; the engine calls ThreadComplete when it has finished.
    ''' </summary>
    Private Sub DoAudit()
        Trace.WriteLine("frmAudit.DoAudit " & SystemName)
        m_Audit = New RemoteAudit(AddressOf ThreadComplete, XmlDoc, SystemName, UserName, Password)
        m_Audit.RegKeyToCollect = m_RegKeyToCollect
        m_AuditThread = New Threading.Thread(AddressOf m_Audit.DoWMIAudit)
        m_AuditThread.Name = "Remote Audit"
        m_AuditThread.Start()
    End Sub

    ''' <summary>
    ''' Runs itself again on the UI thread through Invoke when called from another thread. It
    ''' maps the outcome: a cancel gives Cancel, a non-empty engine Result gives Abort with that
    ''' text, and anything else gives OK. Hide is used instead of Close so the caller can still
    ''' read Result, AssetID and WMINotInstalled afterward.
    ''' </summary>
    Private Sub ThreadComplete()
        Trace.WriteLine("frmAudit.ThreadComplete")
        If Me.InvokeRequired Then
            Dim d As New ThreadCompleteInvoke(AddressOf ThreadComplete)
            Me.Invoke(d)
        Else
            If m_ThreadAbort Then
                Result = "Audit canceled by user"
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Else
                m_WMINotInstalled = m_Audit.WMINotInstalled
                m_AssetID = m_Audit.AssetId
                If m_Audit.Result.Length > 0 Then
                    Result = m_Audit.Result
                    Me.DialogResult = System.Windows.Forms.DialogResult.Abort
                Else
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                End If
            End If
            Me.Hide()
        End If
    End Sub

    Private Delegate Sub ThreadCompleteInvoke()

    ''' <summary>
    ''' Invoke blocks the calling thread until the labels are updated. Maximum is set before
    ''' Value so the value fits the new range, for example Progress 40 with MaxProgress 50.
    ''' </summary>
    Private Sub UpdateAuditProgress(ByVal sender As Object, ByVal e As RemoteAuditEventArgs)
        Try
            If Me.InvokeRequired Then
                Dim d As New UpdateAuditProgressInvoke(AddressOf UpdateAuditProgress)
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
            LogError("frmAudit.UpdateAuditProgress", ex, False)
        End Try
    End Sub

    Private Delegate Sub UpdateAuditProgressInvoke(ByVal sender As Object, ByVal e As RemoteAuditEventArgs)

    ''' <summary>
    ''' StatChanged may be raised off the UI thread, so the event is passed to
    ''' UpdateAuditProgress, which marshals it.
    ''' </summary>
    Private Sub AuditProgress(ByVal sender As Object, ByVal e As RemoteAuditEventArgs) Handles m_Audit.StatChanged
        UpdateAuditProgress(sender, e)
    End Sub

    ''' <summary>
    ''' F1 reaches the form even while the Cancel button has focus because KeyPreview is True.
    ''' </summary>
    Private Sub frmAudit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
            Try
                Help.ShowHelp(Me, AuditConsole.UserSettings.HelpFileName)
            Catch ex As Exception
                LogError("frmAudit.frmAudit_KeyDown", ex, False)
            End Try
        End If
    End Sub

End Class
