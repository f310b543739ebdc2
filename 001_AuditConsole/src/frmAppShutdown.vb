Option Strict On
Option Explicit On 

Imports System.Timers

''' <summary>
''' Load shows the question, OK tells AutoLoader to shut down and then polls until the import ends,
''' and the dialog is hidden with DialogResult OK once IsLoadingAsset is false, or with Cancel if
''' the user declines.
''' </summary>
Public Class frmAppShutdown

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

    Private Const cMyClass As String = "frmAppShutdown."
    ''' <summary>
    ''' Must be set before OK is clicked, because both btnOK_Click and the timer handler dereference
    ''' it.
    ''' </summary>
    Public AutoLoader As frmInventoryUpdate

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Trace.WriteLine("frmAppShutdown.btnCancel_Click")
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Timer1's SynchronizingObject is this form, so Elapsed runs on the UI thread about every 1000
    ''' ms and can set DialogResult and hide the form directly.
    ''' </summary>
    Private Sub Timer1_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles Timer1.Elapsed
        Trace.WriteLine("frmAppShutdown.Timer1_Elapsed")
        If Not AutoLoader.IsLoadingAsset Then
            Trace.WriteLine("frmAppShutdown.Timer1_Elapsed load complete")
            Me.Timer1.Enabled = False
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Hide()
        End If
    End Sub
    Private Sub frmAppShutdown_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
            Try
                Help.ShowHelp(Me, UserSettings.HelpFileName)
            Catch ex As Exception
                Utils.LogError(cMyClass & "frmAppShutdown_KeyDown", ex)
            End Try
        End If
    End Sub
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            Me.Label1.Text = "Waiting for auto inv load process to complete."
            ' The timer starts before Shutdown is called, so polling still runs if Shutdown throws
            ' and is only logged. Both buttons are disabled, so the user can only wait.
            Me.Timer1.Enabled = True
            Me.btnCancel.Enabled = False
            Me.btnOK.Enabled = False
            Me.AutoLoader.Shutdown()
        Catch ex As Exception
            Utils.LogError(cMyClass & "btnOK_Click", ex)
        End Try
    End Sub

    Private Sub frmAppShutdown_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Label1.Text = "Importing audit data!  Quit import and close?"
        Catch ex As Exception
            Utils.LogError(cMyClass & "frmAppShutdown_Load", ex)
        End Try
    End Sub

End Class
