Option Strict On
Option Explicit On 
Imports System.Windows.Forms

Public Class frmShowMessage

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Prefix for every trace and log entry, so each one names this class and the member that wrote
    ''' it.
    ''' </summary>
    Private Const cMyClass As String = "frmShowMessage."
    Public Property MessageAlign() As Drawing.ContentAlignment
        Get
            Return lblMessage.TextAlign
        End Get
        Set(ByVal Value As Drawing.ContentAlignment)
            Me.lblMessage.TextAlign = Value
        End Set
    End Property
    Public WriteOnly Property Message() As String
        Set(ByVal Value As String)
            ' The trace records the caption next to the message, so setting Text before Message
            ' makes the title appear in the log.
            Trace.WriteLine(cMyClass & "Message '" & Me.Text & "','" & Value & "'")
            Me.lblMessage.Text = Value
            ' The length picks one of two fixed layouts: a 41-character message gets a 376x150
            ' client area, and a 40-character one gets 266x102.
            If Me.lblMessage.Text.Length > 40 Then
                Me.lblMessage.Size = New Drawing.Size(360, 102)
                Me.btnOK.Location = New Drawing.Point(151, 118)
                Me.ClientSize = New Drawing.Size(376, 150)
            Else
                Me.lblMessage.Size = New Drawing.Size(250, 50)
                Me.btnOK.Location = New Drawing.Point(100, 70)
                Me.ClientSize = New Drawing.Size(266, 102)
                ' Only the smaller layout re-centres, so the shrunken window stays centred over
                ' its parent.
                Me.CenterToParent()
            End If
        End Set
    End Property

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Trace.WriteLine(cMyClass & "btnOK_Click")
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        ' Hide rather than Close leaves the instance undisposed, so the caller can still read its
        ' DialogResult.
        Me.Hide()
    End Sub

    Private Sub frmShowMessage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Trace.WriteLine(cMyClass & "frmShowMessage_Load")
    End Sub

    Private Sub frmShowMessage_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Trace.WriteLine(cMyClass & "frmShowMessage_Closed")
    End Sub

    Private Sub frmShowMessage_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        ' The designer turns KeyPreview on, so F1 reaches this handler even while the OK button
        ' has focus.
        If e.KeyCode = Keys.F1 Then
            Try
                Help.ShowHelp(Me, UserSettings.HelpFileName)
            Catch ex As Exception
                ' A failure to open help is logged and swallowed, so the dialog stays open.
                LogError(cMyClass & "frmShowMessage_KeyDown", ex, False)
            End Try
        End If
    End Sub
End Class
