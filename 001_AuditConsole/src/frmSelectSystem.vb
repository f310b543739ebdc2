Option Explicit On 

Imports System.ComponentModel

''' <summary>
''' Collects a system name, a user ID and a password. OK and Cancel set DialogResult and hide the
''' form rather than closing it, so the instance and its text boxes stay readable once the modal
''' call returns.
''' </summary>
Public Class frmSelectSystem

    ''' <summary>
    ''' Prefix for Trace output and LogError source names, so each entry reads as class.method.
    ''' </summary>
    Private Const cMyClass As String = "frmSelectSystem."

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Trace.WriteLine(cMyClass & "btnCancel_Click")
        '-----------------------------------------------------------------------
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub btnLogon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogon.Click
        ' Only the user ID is traced; the password text is never written out.
        Trace.WriteLine(cMyClass & "btnLogon_Click UserName '" & txtUserID.Text & "'")
        '-----------------------------------------------------------------------
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    ''' <summary>
    ''' e.Cancel is never set, so focus can still leave an empty box. The ErrorProvider icon only
    ''' marks the box, and an empty message clears the mark.
    ''' </summary>
    Private Sub txtUserID_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txtUserID.Validating
        Trace.WriteLine(cMyClass & "txtUserID_Validating")
        '-----------------------------------------------------------------------
        If txtUserID.Text.Length = 0 Then
            Me.ErrorProvider1.SetError(txtUserID, "Please enter a name to identify the user account that has privileges to access this system")
        Else
            Me.ErrorProvider1.SetError(txtUserID, "")
        End If
    End Sub

    Private Sub txtUserID_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUserID.KeyPress
        Const cInvalidUserNameChars As String = """/[]:;|=,+*?<>"
        Dim TrimmedKeyValue As String = e.KeyChar
        ' Trimming the listed characters from the one-character key string empties it only when
        ' the key is one of them. '*' becomes an empty string and is swallowed through e.Handled,
        ' while 'a' or Backspace keeps length 1 and passes through.
        TrimmedKeyValue = TrimmedKeyValue.Trim(cInvalidUserNameChars.ToCharArray)
        If TrimmedKeyValue.Length = 0 Then
            'The user has pressed one of the invalid UserName characters
            Trace.WriteLine(cMyClass & "txtUserID_KeyPress Not ->" & e.KeyChar & "<-")
            e.Handled = True
        End If
    End Sub

    Private Sub txtUserID_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtUserID.KeyUp
        ' OK is enabled only while both the user ID and the system name are non-empty, and this is
        ' recomputed after every key release in either box.
        Me.btnLogon.Enabled = txtUserID.Text.Length > 0 And txtSystemName.Text.Length > 0
    End Sub

    Private Sub frmSelectSystem_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' On each activation OK is enabled only while both the user ID and the system name are
        ' non-empty, and focus goes to the system name box.
        Me.btnLogon.Enabled = txtUserID.Text.Length > 0 And txtSystemName.Text.Length > 0
        txtSystemName.Focus()
    End Sub

    Private Sub frmSelectSystem_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' KeyPreview is set on the form, so F1 reaches it whichever control has focus. A failure
        ' to open help is logged and swallowed.
        If e.KeyCode = Windows.Forms.Keys.F1 Then
            Try
                Help.ShowHelp(Me, UserSettings.HelpFileName)
            Catch ex As Exception
                LogError(cMyClass & "frmSelectSystem_KeyDown", ex, False)
            End Try
        End If
    End Sub

    Private Sub txtSystemName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtSystemName.Validating
        Trace.WriteLine(cMyClass & "txtSystemName_Validating")
        '-----------------------------------------------------------------------
        If txtSystemName.Text.Length = 0 Then
            Me.ErrorProvider1.SetError(txtSystemName, "Please enter a system name or IP address")
        Else
            Me.ErrorProvider1.SetError(txtSystemName, "")
        End If
    End Sub

    Private Sub txtSystemName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSystemName.KeyPress
        ' This is the same test as the user ID box, but the list leaves out '/', so '/' can be
        ' typed into a system name.
        Const cInvalidUserNameChars As String = """[]:;|=,+*?<>"
        Dim TrimmedKeyValue As String = e.KeyChar
        TrimmedKeyValue = TrimmedKeyValue.Trim(cInvalidUserNameChars.ToCharArray)
        If TrimmedKeyValue.Length = 0 Then
            'The user has pressed one of the invalid characters
            Trace.WriteLine(cMyClass & "txtSystemName_KeyPress Not ->" & e.KeyChar & "<-")
            e.Handled = True
        End If
    End Sub

    Private Sub txtSystemName_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSystemName.KeyUp
        Me.btnLogon.Enabled = txtUserID.Text.Length > 0 And txtSystemName.Text.Length > 0
    End Sub
End Class
