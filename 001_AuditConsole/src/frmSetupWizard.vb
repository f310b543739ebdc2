Public Class frmSetupWizard

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Prefix joined with the handler name when logging, so an error is recorded as
    ''' "frmSetupWizard.frmSetupWizard_KeyDown".
    ''' </summary>
    Private Const cMyClass As String = "frmSetupWizard."

#Region " Variables "

    Public Enum DBTypeRequired
        Jet
        SQLServer
    End Enum

#End Region

#Region "Properties"
    Public ReadOnly Property DBType() As DBTypeRequired
        Get
            ' The choice is read from the radio buttons on each call, and any state other than SQL
            ' Server checked reports Jet; rbnJet starts checked, so an untouched dialog gives Jet.
            If rbnSQLServer.Checked Then
                Return DBTypeRequired.SQLServer
            Else
                Return DBTypeRequired.Jet
            End If
        End Get
    End Property
#End Region

#Region "Event Handlers "
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Trace.WriteLine("frmSetupWizard.btnCancel_Click")

        Me.DialogResult = DialogResult.Cancel
        ' The form is only hidden, not disposed, so the caller can still read DBType after
        ' ShowDialog returns.
        Me.Hide()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Trace.WriteLine("frmSetupWizard.btnOK_Click")

        Me.DialogResult = DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub frmSetupWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' KeyPreview is on, so the form sees F1 even while a child control has focus.
        If e.KeyCode = Keys.F1 Then
            Try
                Help.ShowHelp(Me, UserSettings.HelpFileName)
            Catch ex As Exception
                ' A failure to open help is logged and swallowed, so the dialog stays open.
                LogError(cMyClass & "frmSetupWizard_KeyDown", ex, False)
            End Try
        End If
    End Sub
#End Region


End Class
