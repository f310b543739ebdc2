Imports System.Windows.Forms

''' <summary>
''' Asks for a computer name or IP address and reports the choice through DialogResult. Keystrokes
''' are filtered, Add is enabled only for non-blank text, and both buttons set the result before
''' hiding the form.
''' </summary>
Public Class frmAddResourceToAudit
    Private Const cMyClass As String = "frmAddResourceToAudit."

    Private Sub txtNameIPAddress_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNameIPAddress.KeyPress
        Dim sValidCharacters As String = ChrW(34) & ChrW(47) & "[]:;|=,+*?<>"
        Dim sEvaluateString As String = e.KeyChar

        ' Trimming these characters from a one-character string empties it only when the key is
        ' one of them, so "?" becomes "" and is blocked, while "a" stays and passes.
        sEvaluateString = sEvaluateString.Trim(sValidCharacters.ToCharArray)
        If sEvaluateString.Length = 0 Then
            Trace.WriteLine(cMyClass & "txtNameIPAddress_KeyPress Not ->" & e.KeyChar & "<-")
            e.Handled = True
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Trace.WriteLine(cMyClass & "btnCancel_Click")
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Trace.WriteLine(cMyClass & "btnAdd_Click")
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub txtNameIPAddress_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNameIPAddress.TextChanged
        ' Whitespace-only text counts as empty, which keeps Add, the accept button, disabled.
        If txtNameIPAddress.Text.Trim.Length > 0 Then
            btnAdd.Enabled = True
        Else
            btnAdd.Enabled = False
        End If
    End Sub

    Private Sub frmAddResourceToAudit_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Runs on every activation so the user can start typing at once.
        txtNameIPAddress.Focus()
    End Sub
End Class
