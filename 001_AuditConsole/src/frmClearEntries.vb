''' <summary>
''' Dialog that lets the user choose between clearing all entries and clearing only those older than
''' a number of days. The caller reads the choice back from ClearAll and NumDays after the dialog
''' returns.
''' </summary>
Public Class frmClearEntries

    Private Const cMyClass As String = "frmClearEntries."

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' The two radio buttons share GroupBox1, so checking one unchecks the other. Setting False
    ''' checks btnClearOlderThan, which makes the getter return False. Neither button starts
    ''' checked, so the getter returns False until it is set or the user picks one.
    ''' </summary>
    Public Property ClearAll() As Boolean
        Get
            Return btnClearAll.Checked
        End Get
        Set(ByVal Value As Boolean)

            If Value Then
                btnClearAll.Checked = True
            Else
                btnClearOlderThan.Checked = True
            End If

        End Set
    End Property

    Public Property NumDays() As Integer
        Get
            Return CInt(txtDays.Value)
        End Get
        Set(ByVal Value As Integer)
            ' Values above MaxValue (999) are capped, so 1500 is stored as 999.
            If Value > CInt(txtDays.MaxValue) Then
                txtDays.Value = txtDays.MaxValue
            Else
                txtDays.Value = Value
            End If
        End Set
    End Property


#Region "Control Event Handlers"

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Trace.WriteLine("frmClearEntries.btnCancel_Click")
        ' The form is hidden rather than disposed, so the caller can still read ClearAll and
        ' NumDays.
        Me.DialogResult = DialogResult.Cancel
        Me.Hide()
    End Sub

    ''' <summary>
    ''' The spin buttons are handled here, with each step kept within MinValue..MaxValue. NextItem
    ''' lowers the count and PreviousItem raises it. At 1, NextItem leaves 1, and at 999,
    ''' PreviousItem leaves 999.
    ''' </summary>
    Private Sub txtDays_EditorSpinButtonClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.SpinButtonClickEventArgs) Handles txtDays.EditorSpinButtonClick
        Trace.WriteLine("frmClearEntries.txtDays_EditorSpinButtonClick")

        Dim lnumber As Integer
        Dim lMax As Integer
        Dim lMin As Integer

        lnumber = CInt(txtDays.Value)
        lMax = CInt(txtDays.MaxValue)
        lMin = CInt(txtDays.MinValue)

        Select Case e.ButtonType
            Case Infragistics.Win.UltraWinEditors.SpinButtonItem.NextItem
                If lnumber > lMin Then lnumber -= 1
            Case Infragistics.Win.UltraWinEditors.SpinButtonItem.PreviousItem
                If lnumber < lMax Then lnumber += 1
        End Select
        txtDays.Value = lnumber
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        Trace.WriteLine("frmClearEntries.btnClear_Click")
        Me.DialogResult = DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub frmClearEntries_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' KeyPreview is set, so F1 reaches the form even when a child control has focus. A failure
        ' to open help is logged and not rethrown.
        If e.KeyCode = Keys.F1 Then
            Try
                Dim path As String = AuditConsole.UserSettings.HelpFileName

                System.Windows.Forms.Help.ShowHelp(Me, path)
            Catch ex As Exception
                Dim origin As String = cMyClass & "frmClearEntries_KeyDown"

                Utils.LogError(origin, ex, False)
            End Try
        End If
    End Sub

#End Region

End Class
