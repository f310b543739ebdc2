<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDownloadFile
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ulblMessage = New Infragistics.Win.Misc.UltraLabel
        Me.pbProgress = New System.Windows.Forms.ProgressBar
        Me.SuspendLayout()
        '
        'ulblMessage
        '
        Me.ulblMessage.Location = New System.Drawing.Point(12, 12)
        Me.ulblMessage.Name = "ulblMessage"
        Me.ulblMessage.Size = New System.Drawing.Size(262, 23)
        Me.ulblMessage.TabIndex = 0
        Me.ulblMessage.Text = "Please wait while the upgrade file is downloaded..."
        '
        'pbProgress
        '
        Me.pbProgress.Location = New System.Drawing.Point(12, 41)
        Me.pbProgress.Name = "pbProgress"
        Me.pbProgress.Size = New System.Drawing.Size(245, 21)
        Me.pbProgress.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.pbProgress.TabIndex = 2
        '
        'frmDownloadFile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(269, 80)
        Me.Controls.Add(Me.pbProgress)
        Me.Controls.Add(Me.ulblMessage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmDownloadFile"
        Me.RightToLeftLayout = True
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Downloading File"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ulblMessage As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents pbProgress As System.Windows.Forms.ProgressBar
End Class
