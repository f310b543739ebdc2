Partial Class frmClearEntries
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnClearOlderThan As System.Windows.Forms.RadioButton
    Friend WithEvents btnClearAll As System.Windows.Forms.RadioButton
    Friend WithEvents btnCancel As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnClear As Infragistics.Win.Misc.UltraButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtDays As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim SpinEditorButton1 As Infragistics.Win.UltraWinEditors.SpinEditorButton = New Infragistics.Win.UltraWinEditors.SpinEditorButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnClearAll = New System.Windows.Forms.RadioButton()
        Me.btnClearOlderThan = New System.Windows.Forms.RadioButton()
        Me.txtDays = New Infragistics.Win.UltraWinEditors.UltraNumericEditor()
        Me.btnCancel = New Infragistics.Win.Misc.UltraButton()
        Me.btnClear = New Infragistics.Win.Misc.UltraButton()
        Me.GroupBox1.SuspendLayout()
        CType(Me.txtDays, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.btnClearAll)
        Me.GroupBox1.Controls.Add(Me.btnClearOlderThan)
        Me.GroupBox1.Controls.Add(Me.txtDays)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(351, 96)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Clear options :-"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(296, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 23)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "day(s)"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnClearAll
        '
        Me.btnClearAll.Location = New System.Drawing.Point(32, 56)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(184, 24)
        Me.btnClearAll.TabIndex = 2
        Me.btnClearAll.Text = "Clear all entries"
        '
        'btnClearOlderThan
        '
        Me.btnClearOlderThan.Location = New System.Drawing.Point(32, 24)
        Me.btnClearOlderThan.Name = "btnClearOlderThan"
        Me.btnClearOlderThan.Size = New System.Drawing.Size(184, 24)
        Me.btnClearOlderThan.TabIndex = 1
        Me.btnClearOlderThan.Text = "Clear entries older than"
        '
        'txtDays
        '
        Me.txtDays.ButtonsRight.Add(SpinEditorButton1)
        Me.txtDays.Location = New System.Drawing.Point(224, 24)
        Me.txtDays.MaskInput = "nnn"
        Me.txtDays.MaxValue = 999
        Me.txtDays.MinValue = 1
        Me.txtDays.Name = "txtDays"
        Me.txtDays.PromptChar = " "c
        Me.txtDays.Size = New System.Drawing.Size(64, 21)
        Me.txtDays.TabIndex = 0
        Me.txtDays.Value = 10
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(280, 112)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        '
        'btnClear
        '
        Me.btnClear.Location = New System.Drawing.Point(200, 112)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.TabIndex = 2
        Me.btnClear.Text = "Clear"
        '
        'frmClearEntries
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(370, 144)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.Name = "frmClearEntries"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Clear"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.txtDays, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
