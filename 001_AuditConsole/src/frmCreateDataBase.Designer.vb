Option Strict On
Option Explicit On 

Partial Public Class frmCreateDataBase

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

    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents btnCancel As Infragistics.Win.Misc.UltraButton
	Friend WithEvents ProgressBar1 As Infragistics.Win.UltraWinProgressBar.UltraProgressBar

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblMessage = New System.Windows.Forms.Label
        Me.btnCancel = New Infragistics.Win.Misc.UltraButton
        Me.ProgressBar1 = New Infragistics.Win.UltraWinProgressBar.UltraProgressBar
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.Location = New System.Drawing.Point(21, 8)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(224, 24)
        Me.lblMessage.TabIndex = 0
        Me.lblMessage.Text = "Making your database - please wait"
        Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(96, 56)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.ProgressBar1.Location = New System.Drawing.Point(13, 32)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(240, 16)
        Me.ProgressBar1.Style = Infragistics.Win.UltraWinProgressBar.ProgressBarStyle.Segmented
        Me.ProgressBar1.TabIndex = 3
        Me.ProgressBar1.Text = "[Formatted]"
        Me.ProgressBar1.TextVisible = False
        '
        'frmCreateDataBase
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(266, 86)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblMessage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCreateDataBase"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Create database"
        Me.ResumeLayout(False)

    End Sub

End Class
