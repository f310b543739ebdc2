Option Strict On
Option Explicit On 

Partial Public Class frmDeleteAllAssets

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

	Friend WithEvents ProgressBar1 As Infragistics.Win.UltraWinProgressBar.UltraProgressBar
    Friend WithEvents btnCancel As Infragistics.Win.Misc.UltraButton

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.ProgressBar1 = New Infragistics.Win.UltraWinProgressBar.UltraProgressBar
		Me.btnCancel = New Infragistics.Win.Misc.UltraButton
		Me.SuspendLayout()
		'
		'ProgressBar1
		'
		Me.ProgressBar1.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
		Me.ProgressBar1.Location = New System.Drawing.Point(17, 8)
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(160, 16)
		Me.ProgressBar1.Style = Infragistics.Win.UltraWinProgressBar.ProgressBarStyle.Segmented
		Me.ProgressBar1.TabIndex = 2
		Me.ProgressBar1.Text = "[Formatted]"
		Me.ProgressBar1.TextVisible = False
		'
		'btnCancel
		'
		Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCancel.Location = New System.Drawing.Point(60, 32)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.TabIndex = 3
		Me.btnCancel.Text = "Cancel"
		'
		'frmDeleteAllAssets
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(194, 56)
		Me.Controls.Add(Me.btnCancel)
		Me.Controls.Add(Me.ProgressBar1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.KeyPreview = True
		Me.Name = "frmDeleteAllAssets"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Delete all assets"
		Me.ResumeLayout(False)

	End Sub

End Class
