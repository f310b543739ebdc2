Option Strict On
Option Explicit On

#Region " Imports "

Imports CommonRoutines
Imports System.Diagnostics

#End Region

''' <summary>
''' Asks for the computer name or IP address to audit and hands it back through the form itself.
''' Audit stays disabled until the text box holds more than spaces, and Enter presses it as the
''' AcceptButton. On OK the form only hides, so the caller reads txtIPAddress after ShowDialog
''' returns.
''' </summary>
Public Class frmAuditViaIPAddress

    ''' <summary>
    ''' Prefix for the trace line written when Cancel is pressed.
    ''' </summary>
    Private Const cMyClass As String = "frmAuditViaIPAddress."

#Region " Form initialization "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

#Region " Button Events "

    ''' <summary>
    ''' Close the dialog with a value of Ok
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' Close the dialog.  The calling program will get the IP Address
    ''' </remarks>
    Private Sub btnAudit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAudit.Click
        ' With an empty box the click does nothing and the dialog stays open.
        If txtIPAddress.TextLength > 0 Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Close the dialog with a cancel status
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' Close the dialog
    ''' </remarks>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Trace.WriteLine(cMyClass & "btnCancel_Click")
        ' The designer also makes btnCancel the CancelButton, so pressing Escape ends here
        ' too.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

#End Region

#Region " Text Events "

    ''' <summary>
    ''' Final check if enter button will be enabled
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' Final check if the OK button should be enabled.  If the
    ''' IP Address is not entered then disable the OK button
    ''' </remarks>
    Private Sub txtIPAddress_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtIPAddress.TextChanged
        ' Trimming means text such as "   " keeps Audit disabled; the designer starts it
        ' disabled to match the empty box.
        If txtIPAddress.Text.Trim.Length > 0 Then
            btnAudit.Enabled = True
        Else
            btnAudit.Enabled = False
        End If
    End Sub

#End Region

End Class
