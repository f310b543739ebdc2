''' <summary>
''' Modal progress dialog: the Paint handler and the ImageAnimator frame callback drive each other
''' to animate m_animatedImage. ThreadComplete ends the dialog with OK and stores the found servers
''' in currentServers, while Cancel ends it with Cancel. Both paths hide the form rather than close
''' it, so the caller can still read currentServers after ShowDialog returns.
''' </summary>
Public Class frmScanning
    Inherits System.Windows.Forms.Form

#Region "Class variables"
    Private Const cMyClass As String = "frmScanning."

    Private m_animatedImage As System.Drawing.Bitmap = Nothing
    ''' <summary>
    ''' Set the first time AnimateImage registers the image with ImageAnimator, so later paints do
    ''' not register OnFrameChanged again; nothing shown clears it.
    ''' </summary>
    Private m_currentlyAnimating As Boolean = False
    Private m_GetServerNames As System.Threading.Thread
    Private m_ServerNames As ServerNames
    Public currentServers As ServerNodes.ServerNames
    Public dtNetworkScanList As DataTable

#End Region

    Public Sub New()
        InitializeComponent()
        AddHandler Load, AddressOf frmScanning_Load
    End Sub

#Region "Form overrides"
    ''' <summary>
    ''' Loads the animation, starts collecting the server names on a worker thread, which ends in
    ''' ThreadComplete, and starts animating while it runs.
    ''' </summary>
    Private Sub frmScanning_Load(ByVal sender As Object, ByVal e As EventArgs)
        Trace.WriteLine("frmScanning.frmScanning_Load")
        Try
            m_animatedImage = New Bitmap(Me.GetType.Assembly.GetManifestResourceStream("AuditConsole.Scanning.gif"))
            m_ServerNames = New ServerNames(AddressOf ThreadComplete)
            m_ServerNames.NetworkScanList = dtNetworkScanList
            m_GetServerNames = New System.Threading.Thread(AddressOf m_ServerNames.BeginProcessing)
            m_GetServerNames.Name = "Get Server Names"
            m_GetServerNames.Start()
            AnimateImage()
        Catch ex As Exception
            Utils.LogError("frmScanning.frmScanning_Load", ex, False)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Trace.WriteLine("frmScanning.btnCancel_Click")
        Try
            ' Unregistering the frame callback ends the Invalidate/Paint cycle; a failure here is
            ' only logged, so the dialog still hides with Cancel.
            System.Drawing.ImageAnimator.StopAnimate(m_animatedImage, AddressOf Me.OnFrameChanged)
        Catch ex As Exception
            Utils.LogError("frmScanning.btnCancel_Click", ex, False)
        End Try
        'and hide the form
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Hide()
    End Sub

    ''' <summary>
    ''' Each frame change invalidates the form, so this runs once per frame: it refreshes the title
    ''' through AnimateImage, advances to the current frame, draws it at (10,10) inside a 300x45
    ''' black frame and overlays a red 65x56 box.
    ''' </summary>
    Private Sub frmScanning_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
        Handles MyBase.Paint
        Try
            AnimateImage()
            ' Get the next frame ready for rendering.
            ImageAnimator.UpdateFrames()

            ' Draw the next frame in the animation.
            e.Graphics.DrawImage(Me.m_animatedImage, New Point(10, 10))
            ' Dispose of the resources created.
            Using myPen As Pen = New Pen(Color.Black, 1)
                e.Graphics.DrawRectangle(myPen, 10, 10, 300, 45)
            End Using

            Using myPen As Pen = New Pen(Color.Red, 2)
                e.Graphics.DrawRectangle(myPen, 130, 5, 65, 56)
            End Using

        Catch exc As Exception
            Utils.LogError("frmScanning.frmScanning_Paint", exc, False)
        End Try
    End Sub

    Private Sub OnFrameChanged(ByVal o As Object, ByVal e As EventArgs)
        ' Invalidate only queues a repaint, so the drawing itself stays in the Paint handler on
        ' the UI thread.
        Invalidate()
    End Sub
#End Region

#Region "Animate while the server names are being retrieved"
    Public Sub AnimateImage()
        Try
            Dim strText As String = "Scanning network"
            If Not m_ServerNames Is Nothing Then
                ' With a status of, say, "Found 3", the caption becomes "Scanning network - Found
                ' 3"; because Paint calls this every frame, the title follows the status as it
                ' changes.
                strText &= " - " & m_ServerNames.Status
            End If
            Me.Text = strText
            If Not m_currentlyAnimating Then
                m_currentlyAnimating = True
                System.Drawing.ImageAnimator.Animate(m_animatedImage, AddressOf Me.OnFrameChanged)
            End If
        Catch ex As Exception
            Utils.LogError("frmScanning.AnimateImage", ex, False)
        End Try
    End Sub

    Public Delegate Sub ThreadCompleteInvoke(ByRef Servers As ServerNodes.ServerNames)
    Private Sub ThreadComplete(ByRef Servers As ServerNodes.ServerNames)
        Dim myInvoke As ThreadCompleteInvoke
        Try
            ' When called from another thread, the same method is re-run on the UI thread through
            ' Invoke and this call returns, so the dialog result and Hide below only run on the UI
            ' thread.
            If Me.InvokeRequired Then
                Trace.WriteLine("frmScanning.ThreadComplete InvokeRequired")
                myInvoke = New ThreadCompleteInvoke(AddressOf ThreadComplete)
                Me.Invoke(myInvoke, New Object() {Servers})
                Return
            Else
                If Servers Is Nothing Then
                    Trace.WriteLine("frmScanning.ThreadComplete null")
                Else
                    Trace.WriteLine("frmScanning.ThreadComplete count " & CStr(Servers.Count))
                End If
                currentServers = Servers
                Me.m_GetServerNames = Nothing
                Me.currentServers = Servers
                System.Drawing.ImageAnimator.StopAnimate(Me.m_animatedImage, AddressOf Me.OnFrameChanged)
            End If
        Catch ex As Exception
            Trace.WriteLine("frmScanning.ThreadComplete Err -> " & ex.Message)
        End Try
        ' Reached even if the block above threw, so the UI-thread call always ends the dialog with
        ' OK, possibly with currentServers still Nothing.
        DialogResult = System.Windows.Forms.DialogResult.OK
        Hide()
    End Sub
#End Region

    Private Sub frmScanning_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
                                                                                Handles MyBase.KeyDown
        ' The form has KeyPreview set, so F1 reaches this handler even while the Cancel button has
        ' focus.
        If e.KeyCode = Keys.F1 Then
            Try
                System.Windows.Forms.Help.ShowHelp(Me, UserSettings.HelpFileName)
            Catch ex As Exception
                Utils.LogError("frmScanning.frmScanning_KeyDown", ex, False)
            End Try
        End If
    End Sub

    Private Sub frmScanning_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Me.Width = 328
        ' Centres the button with integer division: with a 75-pixel button, Left = 164 - 37 = 127.
        Me.btnCancel.Left = (328 \ 2) - (Me.btnCancel.Width \ 2)
    End Sub

End Class
