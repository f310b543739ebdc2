Imports System.Management
Imports System.Threading


Public Class frmWMIQueryRunning
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Prefix for the method names passed to LogError.
    ''' </summary>
    Const cMyClass As String = "frmWMIQueryRunning."

    Private m_WorkerThread As Thread
    Private m_WMIClass As String
    ''' <summary>
    ''' Set by btnCancel_Click on the UI thread and polled by WorkerThread once per returned object,
    ''' so a cancel only takes effect when the next object arrives.
    ''' </summary>
    Private m_WorkerShutdown As Boolean = False
    ''' <summary>
    ''' Created by WorkerThread with one string column per property name. It stays Nothing if the
    ''' class name is empty or the query fails before it is built, and after a cancel it holds only
    ''' the rows read so far.
    ''' </summary>
    Private m_dtResults As System.Data.DataTable

    ''' <summary>
    ''' Scope the query runs against. Load starts the worker at once, so this must be set before the
    ''' form is shown.
    ''' </summary>
    Private m_ManagementScope As ManagementScope

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region

    Public Property WMIClass() As String
        Get
            Return m_WMIClass
        End Get
        Set(ByVal Value As String)
            m_WMIClass = Value
        End Set
    End Property

    ''' <summary>
    ''' Read after the dialog closes. It is complete only when DialogResult is OK.
    ''' </summary>
    Public ReadOnly Property WMIQueryOutput() As System.Data.DataTable
        Get
            Return m_dtResults
        End Get
    End Property

    Public Property WMIManagementScope() As ManagementScope
        Get
            Return m_ManagementScope
        End Get
        Set(ByVal Value As ManagementScope)
            m_ManagementScope = Value
        End Set
    End Property

    Private Sub frmWMIQueryRunning_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The bar runs 0 to 9 to match the iIndex Mod 10 values sent by WorkerThread, so it
            ' cycles instead of showing a percentage, since the object count is never computed.
            UltraProgressBar1.Maximum = 9
            UltraProgressBar1.Minimum = 0

            ' The query runs off the UI thread so the dialog keeps painting and Cancel can be
            ' clicked. The worker closes the form through HideMe when it ends.
            m_WorkerThread = New Thread(AddressOf WorkerThread)
            m_WorkerThread.Name = "WMI Worker"
            m_WorkerThread.Priority = ThreadPriority.BelowNormal
            m_WorkerThread.Start()
        Catch ex As Exception
            LogError(cMyClass & "frmWMIQueryRunning_Load", ex)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Trace.WriteLine("frmWMIQueryRunning.btnCancel_Click")
        ' Disabled so repeated clicks do nothing more. The form stays open until the worker sees
        ' the flag and calls HideMe.
        btnCancel.Enabled = False
        m_WorkerShutdown = True
    End Sub

    Private Delegate Sub UpdateProgress_Delegate(ByVal Value As Integer)
    Private Delegate Sub HideMe_Delegate(ByVal Result As DialogResult)

    Private Sub WorkerThread()
        ' Stays Cancel on an empty class name or a shutdown request. Becomes OK only after every
        ' object is read, and Abort on any exception.
        Dim Result As DialogResult = DialogResult.Cancel
        Try
            Thread.Sleep(500)
            If m_WMIClass Is Nothing OrElse WMIClass.Length = 0 Then
                Trace.WriteLine("frmWMIQueryRunning.WorkerThread Err WMIClass not set!")
                GoTo DoneWorking
            End If

            Dim iIndex As Integer = 0
            ' Selects every property of every instance of the class in the given scope. The class
            ' name is joined straight into the query text.
            Using mosData As ManagementObjectSearcher = _
                New ManagementObjectSearcher(m_ManagementScope, _
                                             New ObjectQuery("SELECT * FROM " & WMIClass), Nothing)

            m_dtResults = New System.Data.DataTable(WMIClass)

            Using mocData As ManagementObjectCollection = mosData.Get()
            For Each moWMI As ManagementObject In mocData
                Using moWMI
                Dim pData As PropertyDataCollection = moWMI.Properties

                ' Checked before the object is added, so a cancelled run keeps only whole rows.
                If (m_WorkerShutdown) Then
                    Trace.WriteLine("frmWMIQueryRunning.WorkerThread Shutdown requested")
                    GoTo DoneWorking
                End If

                ' Example: the 23rd object has iIndex 22, which sets the bar to 2.
                UpdateProgress(iIndex Mod 10)

                Dim prop As PropertyData
                ' Columns are added as new property names appear, all typed String. A row from an
                ' instance that lacks a property leaves that cell DBNull.
                For Each prop In pData
                    If Not (m_dtResults.Columns.Contains(prop.Name)) Then
                        m_dtResults.Columns.Add(prop.Name, GetType(System.String))
                    End If
                Next

                Dim r As DataRow
                r = m_dtResults.NewRow
                For Each prop In pData
                    Dim sValue As String = ""
                    sValue = Utils.DecodeWMIValue(prop)
                    Trace.WriteLine("Name '" & prop.Name & "' -> " & sValue)
                    Try
                        r.Item(prop.Name) = sValue
                    Catch ex As Exception
                        Trace.WriteLine("frmWMIQueryRunning.WorkerThread Err Set Field '" & prop.Name & "'")
                    End Try
                Next
                Try
                    m_dtResults.Rows.Add(r)
                Catch ex As Exception
                    Trace.WriteLine("frmWMIQueryRunning.WorkerThread Row Add Err " & ex.Message)
                End Try
                iIndex = iIndex + 1
                End Using
            Next
            End Using
            End Using

            ' Fills the bar before the final pause so the finish is visible.
            UpdateProgress(9)
            Thread.Sleep(500)
            Result = DialogResult.OK
        Catch ex As Exception
            Trace.WriteLine("frmWMIQueryRunning.WorkerThread Err " & ex.Message)
            Result = DialogResult.Abort
        End Try
' Reached by GoTo on an empty class or a cancel, and by falling through after success or an
' exception, so every path closes the dialog.
DoneWorking:
        Trace.WriteLine("frmWMIQueryRunning.WorkerThread Complete")
        Me.HideMe(Result)
    End Sub

    ''' <summary>
    ''' Called from the worker. It re-invokes itself on the UI thread, and Invoke blocks the worker
    ''' until the bar is set.
    ''' </summary>
    Private Sub UpdateProgress(ByVal Value As Integer)
        Try
            If UltraProgressBar1.InvokeRequired Then
                Dim d As New UpdateProgress_Delegate(AddressOf UpdateProgress)
                Me.UltraProgressBar1.Invoke(d, New Object() {Value})
            Else
                UltraProgressBar1.Value = Value
            End If
        Catch ex As Exception
            Trace.WriteLine("frmWMIQueryRunning.UpdateProgress Err " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same self-marshalling as UpdateProgress. Setting DialogResult and hiding ends a
    ''' modal ShowDialog with that result.
    ''' </summary>
    Private Sub HideMe(ByVal Result As DialogResult)
        Try
            If Me.InvokeRequired Then
                Dim d As New HideMe_Delegate(AddressOf HideMe)
                Me.Invoke(d, New Object() {Result})
            Else
                Me.DialogResult = Result
                Me.Hide()
            End If
        Catch ex As Exception
            Trace.WriteLine("frmWMIQueryRunning.HideMe Err " & ex.Message)
        End Try
    End Sub

End Class
