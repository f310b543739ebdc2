Partial Public Class frmQuestionnaireNewPageName
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Prefix for every trace entry, so each entry names this form and the handler that wrote it.
    ''' </summary>
    Private Const cMyClass As String = "frmQuestionnaireNewPageName."

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Trace.WriteLine(cMyClass & "btnCancel_Click")
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Trace.WriteLine(cMyClass & "btnOK_Click")
        Me.DialogResult = Windows.Forms.DialogResult.OK
        ' The 25-character limit comes only from the text box's MaxLength; no name is checked
        ' here, so an empty name still returns OK.
        Me.Hide()
    End Sub

End Class
