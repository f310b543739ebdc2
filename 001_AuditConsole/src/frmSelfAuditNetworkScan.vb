Public Class frmSelfAuditNetworkScan

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region


#Region "Constants"
    ''' <summary>
    ''' Prefix joined with the handler name when logging errors from this form.
    ''' </summary>
    Private Const cMyClass As String = "frmSelfAuditNetworkScan."
#End Region

#Region "Properties"

    ''' <summary>
    ''' Passes straight through to the checkbox, so a caller can set it before showing the form and
    ''' read the user's choice after it is hidden.
    ''' </summary>
    Public Property ShowAtStartup() As Boolean
        Get
            Return chkShowAtStartup.Checked
        End Get

        Set(ByVal Value As Boolean)
            chkShowAtStartup.Checked = Value
        End Set
    End Property

#End Region
    Private Sub btnYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYes.Click
        Trace.WriteLine("frmSelfAuditNetworkScan.btnYes_Click")
        ' The result is Yes, not OK, so callers must test for DialogResult.Yes.
        Me.DialogResult = DialogResult.Yes
        Me.Hide()
    End Sub

    Private Sub btnNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNo.Click
        Trace.WriteLine("frmSelfAuditNetworkScan.btnNo_Click")
        ' This overrides the Cancel result btnNo has in the designer; closing from the title bar
        ' can still return Cancel.
        Me.DialogResult = DialogResult.No
        Me.Hide()
    End Sub

    Private Sub frmSelfAuditNetworkScan_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' KeyPreview lets F1 reach the form whichever control has focus.
        If e.KeyCode = Keys.F1 Then
            Try
                Help.ShowHelp(Me, UserSettings.HelpFileName)
            Catch ex As Exception
                ' Help errors are logged and swallowed rather than raised.
                LogError(cMyClass & "frmSelfAuditNetworkScan_KeyDown", ex, False)
            End Try
        End If
    End Sub

End Class
