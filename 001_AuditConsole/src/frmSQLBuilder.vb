''' <summary>
''' Modal editor for a single SQL string: the caller sets SQL, shows the form, checks DialogResult,
''' then reads SQL back from the editor.
''' </summary>
Public Class frmSQLBuilder
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Class name with a trailing dot, ready to prefix a member name in log text.
    ''' </summary>
    Private Const cMyClass As String = "frmSQLBuilder."
#Region " Windows Form Designer generated code "

    ' ************************************************************************************************
    ' Sub: New
    ' Description: Public constructor that calls the windows forms designer required for initialization
    ' ************************************************************************************************
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region


#Region " Properties "

    ' ************************************************************************************************
    ' Property: SQL
    ' Description: Gets or sets the SQL for this form.
    ' Parameters: None
    ' Returns: The SQL for this form
    ' ************************************************************************************************
    Public Property SQL() As String
        Get
            ' There is no backing field, so the value is whatever the editor holds now, including
            ' edits the user made before cancelling.
            Return txtSQL.Text
        End Get
        Set(ByVal Value As String)
            ' Setting this before showing the form pre-fills the editor; the Activated handler
            ' then puts the caret at the start.
            txtSQL.Text = Value
        End Set
    End Property

#End Region

#Region " Event handlers "

    ' ************************************************************************************************
    ' Sub: btnOK_Click
    ' Description: Apply the SQL
    ' Parameters: None 
    ' Returns:
    ' Notes: 
    ' ************************************************************************************************
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            ' The trace sits inside the Try so a failing listener is logged and cannot stop the
            ' dialog from returning OK; the arrows mark where the text starts and ends, so leading
            ' or trailing spaces show up.
            Trace.WriteLine("frmSQLBuilder.btnOK_Click SQL ->" & txtSQL.Text & "<-")
        Catch ex As Exception
            LogError("frmSQLBuilder.btnOK_Click", ex, False)
        End Try
        ' Hide rather than Close leaves the form and its editor undisposed, so the caller can
        ' still read SQL after ShowDialog returns.
        Me.DialogResult = DialogResult.OK
        Me.Hide()
    End Sub

    ' ************************************************************************************************
    ' Sub: btnCancel_Click
    ' Description: Cancel the form
    ' Parameters: None 
    ' Returns:
    ' Notes: 
    ' ************************************************************************************************
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Trace.WriteLine("frmSQLBuilder.btnCancel_Click")
        ' This matches the button's own DialogResult, which is also what Escape produces through
        ' the form's CancelButton.
        Me.DialogResult = DialogResult.Cancel
        Me.Hide()
    End Sub

    ' ************************************************************************************************
    ' Sub: frmSQLBuilder_Load
    ' Description: Load the form
    ' Parameters: None 
    ' Returns:
    ' Notes: 
    ' ************************************************************************************************
    Private Sub frmSQLBuilder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Trace.WriteLine("frmSQLBuilder.frmSQLBuilder_Load")
    End Sub

    ' ************************************************************************************************
    ' Sub: frmSQLBuilder_Closed
    ' Description: The form is closed by the user
    ' Parameters: None 
    ' Returns:
    ' Notes: 
    ' ************************************************************************************************
    Private Sub frmSQLBuilder_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Trace.WriteLine("frmSQLBuilder.frmSQLBuilder_Closed")
    End Sub

    ' ************************************************************************************************
    ' Sub: frmSQLBuilder_KeyDown
    ' Description: The user pressed a key
    ' Parameters: None 
    ' Returns:
    ' Notes: 
    ' ************************************************************************************************
    Private Sub frmSQLBuilder_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' CStr on the Keys enum writes its number without modifier flags, so F1 logs 112 and
        ' Ctrl+A logs 65.
        Trace.WriteLine("frmSQLBuilder.frmSQLBuilder_KeyPress Key " & CStr(e.KeyCode))
        Select Case e.KeyCode
            ' KeyPreview is on, so the form sees Ctrl+A before the focused editor does and selects
            ' all of the query text.
            Case Keys.A
                If e.Control Then
                    txtSQL.SelectAll()
                End If
            Case Keys.F1
                Try
                    ' Help errors are logged, not raised, so a missing help file leaves the form
                    ' usable.
                    Help.ShowHelp(Me, UserSettings.HelpFileName)
                Catch ex As Exception
                    LogError("frmSQLBuilder.frmSQLBuilder_KeyPress", ex, False)
                End Try
            Case Keys.Escape
                ' Escape moves focus off the editor onto Help and is marked handled so the key is
                ' not processed further.
                btnHelp.Focus()
                e.Handled = True
        End Select
    End Sub

    ' ************************************************************************************************
    ' Sub: frmSQLBuilder_Activated
    ' Description: Set to the start of the edit window
    ' Parameters: None 
    ' Returns:
    ' Notes: 
    ' ************************************************************************************************
    Private Sub frmSQLBuilder_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Trace.WriteLine("frmSQLBuilder.frmSQLBuilder_Activated")
        ' This runs on every activation, so returning to the form drops any selection and puts the
        ' caret at the start with nothing selected.
        txtSQL.Select(0, 0)
    End Sub

    ' ************************************************************************************************
    ' Sub: btnHelp_Click
    ' Description: Show help for this form
    ' Parameters: None 
    ' Returns:
    ' Notes: 
    ' ************************************************************************************************
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Trace.WriteLine("frmSQLBuilder.btnHelp_Click")
        Try
            ' This is the same help call as F1, with its own log source name so the entry shows
            ' which path failed.
            Help.ShowHelp(Me, UserSettings.HelpFileName)
        Catch ex As Exception
            LogError("frmSQLBuilder.btnHelp_Click", ex, False)
        End Try
    End Sub

#End Region

End Class
' ************************************************************************************************
' Class: frmSQLBuilder (Inherits System.Windows.Forms.Form)
' Description: Build a SQL statement
' Parameters:
' Returns:
' Notes:
' ************************************************************************************************
