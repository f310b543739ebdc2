<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSupportExpired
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
        Me.llblSupportMessage = New System.Windows.Forms.LinkLabel
        Me.btnOK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'llblSupportMessage
        '
        Me.llblSupportMessage.AutoSize = True
        Me.llblSupportMessage.LinkArea = New System.Windows.Forms.LinkArea(0, 0)
        Me.llblSupportMessage.Location = New System.Drawing.Point(12, 19)
        Me.llblSupportMessage.MaximumSize = New System.Drawing.Size(280, 0)
        Me.llblSupportMessage.Name = "llblSupportMessage"
        Me.llblSupportMessage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.llblSupportMessage.Size = New System.Drawing.Size(269, 39)
        Me.llblSupportMessage.TabIndex = 0
        Me.llblSupportMessage.Text = "Please visit www.galnofen.com to renew your support. This will entitle you to u" & _
            "pgrade to the latest version of galnoFen."
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(107, 67)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'frmSupportExpired
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(312, 102)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.llblSupportMessage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSupportExpired"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Your support has expired"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents llblSupportMessage As System.Windows.Forms.LinkLabel
    Friend WithEvents btnOK As System.Windows.Forms.Button
End Class
