''' <summary>
''' Dialog confirming that the console may close so the database can be compacted. The caller checks
''' DialogResult: OK means proceed and Cancel means stay open.
''' </summary>
Public Class frmCompactAndRepairJet

    Private Const cMyClass As String = "frmCompactAndRepairJet."

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region "Control Event Handlers"

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Trace.WriteLine("frmCompactAndRepairJet.btnCancel_Click")
        Me.DialogResult = DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        Trace.WriteLine("frmCompactAndRepairJet.btnStart_Click")
        ' OK is returned only from Start. Escape does nothing, because no CancelButton is
        ' assigned.
        Me.DialogResult = DialogResult.OK
        Me.Hide()
    End Sub
#End Region

End Class
