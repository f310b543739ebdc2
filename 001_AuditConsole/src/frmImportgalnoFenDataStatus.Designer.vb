Partial Class frmImportgalnoFenDataStatus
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

	Friend WithEvents btnCancel As Infragistics.Win.Misc.UltraButton
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents ProgressBar1 As Infragistics.Win.UltraWinProgressBar.UltraProgressBar
	Friend WithEvents lblStatus As System.Windows.Forms.Label

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.btnCancel = New Infragistics.Win.Misc.UltraButton
		Me.ProgressBar1 = New Infragistics.Win.UltraWinProgressBar.UltraProgressBar
		Me.lblStatus = New System.Windows.Forms.Label
		Me.Label6 = New System.Windows.Forms.Label
		Me.SuspendLayout()
		'
		'btnCancel
		'
		Me.btnCancel.Location = New System.Drawing.Point(136, 72)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.TabIndex = 0
		Me.btnCancel.Text = "Cancel"
		'
		'ProgressBar1
		'
		Me.ProgressBar1.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
		Me.ProgressBar1.Location = New System.Drawing.Point(8, 48)
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(328, 16)
		Me.ProgressBar1.Style = Infragistics.Win.UltraWinProgressBar.ProgressBarStyle.Continuous
		Me.ProgressBar1.TabIndex = 1
		Me.ProgressBar1.Text = "[Formatted]"
		Me.ProgressBar1.TextVisible = False
		'
		'lblStatus
		'
		Me.lblStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lblStatus.Location = New System.Drawing.Point(104, 8)
		Me.lblStatus.Name = "lblStatus"
		Me.lblStatus.Size = New System.Drawing.Size(232, 23)
		Me.lblStatus.TabIndex = 18
		Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label6
		'
		Me.Label6.Location = New System.Drawing.Point(0, 8)
		Me.Label6.Name = "Label6"
		Me.Label6.TabIndex = 19
		Me.Label6.Text = "Status"
		Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'frmImportgalnoFenDataStatus
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(346, 104)
		Me.Controls.Add(Me.Label6)
		Me.Controls.Add(Me.lblStatus)
		Me.Controls.Add(Me.ProgressBar1)
		Me.Controls.Add(Me.btnCancel)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.Name = "frmImportgalnoFenDataStatus"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Import galnoFen data status"
		Me.ResumeLayout(False)

	End Sub

End Class
