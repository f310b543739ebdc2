Option Strict On
Option Explicit On

''' <summary>
''' Asks for the user ID and password to audit the remote system named in lblRemoteSystem. The
''' caller fills all three before ShowDialog and reads the two text boxes after OK; OK and Cancel
''' hide the form so the instance stays readable.
''' </summary>
Public Class frmLogon

    Private Const cMyClass As String = "frmLogon."

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Only the user ID is traced; the password text is never written out.
        Trace.WriteLine(cMyClass & "btnOK_Click UserName '" & txtUserID.Text & "'")
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Trace.WriteLine(cMyClass & "btnCancel_Click")
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub frmLogon_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' The user ID comes prefilled with the last one used, so focus goes to the password.
        If txtUserID.TextLength > 0 Then
            txtPassword.Focus()
        Else
            txtUserID.Focus()
        End If
    End Sub

End Class
