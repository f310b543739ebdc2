Partial Class frmResolveSoftware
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
    Friend WithEvents btnClose As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnStart As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnStop As Infragistics.Win.Misc.UltraButton
    Friend WithEvents UltraProgressBar1 As Infragistics.Win.UltraWinProgressBar.UltraProgressBar
    Friend WithEvents txtTotalToResolve As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents txtResolvedSoFar As Infragistics.Win.UltraWinEditors.UltraTextEditor
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnClose = New Infragistics.Win.Misc.UltraButton
        Me.btnStart = New Infragistics.Win.Misc.UltraButton
        Me.btnStop = New Infragistics.Win.Misc.UltraButton
        Me.txtTotalToResolve = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.UltraProgressBar1 = New Infragistics.Win.UltraWinProgressBar.UltraProgressBar
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtResolvedSoFar = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        CType(Me.txtTotalToResolve, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtResolvedSoFar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(220, 72)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "Close"
        '
        'btnStart
        '
        Me.btnStart.Location = New System.Drawing.Point(60, 72)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.TabIndex = 2
        Me.btnStart.Text = "Start"
        '
        'btnStop
        '
        Me.btnStop.Enabled = False
        Me.btnStop.Location = New System.Drawing.Point(140, 72)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.TabIndex = 3
        Me.btnStop.Text = "Stop"
        '
        'txtTotalToResolve
        '
        Me.txtTotalToResolve.Location = New System.Drawing.Point(136, 16)
        Me.txtTotalToResolve.Name = "txtTotalToResolve"
        Me.txtTotalToResolve.ReadOnly = True
        Me.txtTotalToResolve.Size = New System.Drawing.Size(64, 21)
        Me.txtTotalToResolve.TabIndex = 5
        Me.txtTotalToResolve.TabStop = False
        '
        'UltraProgressBar1
        '
        Me.UltraProgressBar1.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.UltraProgressBar1.Location = New System.Drawing.Point(25, 48)
        Me.UltraProgressBar1.Name = "UltraProgressBar1"
        Me.UltraProgressBar1.Size = New System.Drawing.Size(304, 16)
        Me.UltraProgressBar1.Style = Infragistics.Win.UltraWinProgressBar.ProgressBarStyle.Continuous
        Me.UltraProgressBar1.TabIndex = 6
        Me.UltraProgressBar1.Text = "[Formatted]"
        Me.UltraProgressBar1.TextVisible = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 24)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Number to resolve"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(208, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 24)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Resolved"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtResolvedSoFar
        '
        Me.txtResolvedSoFar.Location = New System.Drawing.Point(280, 16)
        Me.txtResolvedSoFar.Name = "txtResolvedSoFar"
        Me.txtResolvedSoFar.ReadOnly = True
        Me.txtResolvedSoFar.Size = New System.Drawing.Size(64, 21)
        Me.txtResolvedSoFar.TabIndex = 10
        Me.txtResolvedSoFar.TabStop = False
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 106)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Size = New System.Drawing.Size(354, 22)
        Me.StatusBar1.SizingGrip = False
        Me.StatusBar1.TabIndex = 11
        '
        'frmResolveSoftware
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(354, 128)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.txtResolvedSoFar)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.UltraProgressBar1)
        Me.Controls.Add(Me.txtTotalToResolve)
        Me.Controls.Add(Me.btnStop)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.Name = "frmResolveSoftware"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Resolve software via master dictionary"
        CType(Me.txtTotalToResolve, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtResolvedSoFar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
