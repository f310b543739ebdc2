Partial Public Class frmAgentConfig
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

  Friend WithEvents btnBrowse As Infragistics.Win.Misc.UltraButton
  Friend WithEvents lstAudit As System.Windows.Forms.ListBox
  Friend WithEvents btnClose As Infragistics.Win.Misc.UltraButton

  'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.lstAudit = New System.Windows.Forms.ListBox
    Me.btnBrowse = New Infragistics.Win.Misc.UltraButton
    Me.btnClose = New Infragistics.Win.Misc.UltraButton
    Me.SuspendLayout()
    '
    'lstAudit
    '
    Me.lstAudit.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lstAudit.Location = New System.Drawing.Point(0, 0)
    Me.lstAudit.Name = "lstAudit"
    Me.lstAudit.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
    Me.lstAudit.Size = New System.Drawing.Size(456, 329)
    Me.lstAudit.TabIndex = 0
    '
    'btnBrowse
    '
    Me.btnBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnBrowse.Location = New System.Drawing.Point(288, 336)
    Me.btnBrowse.Name = "btnBrowse"
    Me.btnBrowse.TabIndex = 1
    Me.btnBrowse.Text = "Browse"
    '
    'btnClose
    '
    Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.btnClose.Location = New System.Drawing.Point(368, 336)
    Me.btnClose.Name = "btnClose"
    Me.btnClose.TabIndex = 2
    Me.btnClose.Text = "Close"
    '
    'frmAgentConfig
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.CancelButton = Me.btnClose
    Me.ClientSize = New System.Drawing.Size(456, 368)
    Me.Controls.Add(Me.btnClose)
    Me.Controls.Add(Me.btnBrowse)
    Me.Controls.Add(Me.lstAudit)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
    Me.KeyPreview = True
    Me.MinimumSize = New System.Drawing.Size(368, 376)
    Me.Name = "frmAgentConfig"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Summary of agent configuration"
    Me.ResumeLayout(False)

  End Sub

End Class
