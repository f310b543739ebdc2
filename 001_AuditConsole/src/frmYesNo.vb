Public Class frmYesNo
    Inherits System.Windows.Forms.Form
    Const cMyClass As String = "frmYesNo."

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region

    ''' <summary>
    ''' Sizes the dialog to the text. Messages over 40 characters get the larger designer layout,
    ''' and shorter ones get a compact layout. Example: a 25-character message gets a 266 by 102
    ''' client area with the buttons at x 52 and 140. Only the compact branch recenters on the
    ''' parent.
    ''' </summary>
    Public WriteOnly Property Message() As String
        Set(ByVal Value As String)
            lblMessage.Text = Value
            If (lblMessage.Text.Length > 40) Then
                Me.lblMessage.Size = New Size(360, 64)
                Me.btnYes.Location = New Point(107, 80)
                Me.btnNo.Location = New Point(195, 80)
                Me.ClientSize = New System.Drawing.Size(376, 112)
            Else
                Me.lblMessage.Size = New Size(250, 50)
                Me.btnYes.Location = New Point(52, 70)
                Me.btnNo.Location = New Point(140, 70)
                Me.ClientSize = New System.Drawing.Size(266, 102)
                Me.CenterToParent()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Each button sets its own result and hides the form, which ends a modal ShowDialog with Yes
    ''' or No.
    ''' </summary>
    Private Sub btnNo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNo.Click
        Trace.WriteLine("frmYesNo.btnNo_Click")
        Me.DialogResult = DialogResult.No
        Me.Hide()
    End Sub

    Private Sub btnYes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnYes.Click
        Trace.WriteLine("frmYesNo.btnYes_Click")
        Me.DialogResult = DialogResult.Yes
        Me.Hide()
    End Sub

    ''' <summary>
    ''' KeyPreview lets F1 reach the form even when a button has focus. A failure to open the help
    ''' file is logged, not raised.
    ''' </summary>
    Private Sub frmYesNo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
            Try
                System.Windows.Forms.Help.ShowHelp(Me, UserSettings.HelpFileName)
            Catch ex As Exception
                LogError(cMyClass & "frmYesNo_KeyDown", ex)
            End Try
        End If
    End Sub
End Class
