Partial Class frmSoftwareDictionary
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSoftwareDictionary))
    Me.Panel1 = New System.Windows.Forms.Panel
    Me.btnCancel = New Infragistics.Win.Misc.UltraButton
    Me.Splitter1 = New System.Windows.Forms.Splitter
    Me.UltraTree1 = New Infragistics.Win.UltraWinTree.UltraTree
    Me.Splitter2 = New System.Windows.Forms.Splitter
    Me.UltraGrid1 = New Infragistics.Win.UltraWinGrid.UltraGrid
    Me.Panel1.SuspendLayout()
    CType(Me.UltraTree1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.UltraGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'Panel1
    '
    Me.Panel1.Controls.Add(Me.btnCancel)
    Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.Panel1.Location = New System.Drawing.Point(0, 390)
    Me.Panel1.Name = "Panel1"
    Me.Panel1.Size = New System.Drawing.Size(536, 40)
    Me.Panel1.TabIndex = 0
    '
    'btnCancel
    '
    Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.btnCancel.Location = New System.Drawing.Point(432, 8)
    Me.btnCancel.Name = "btnCancel"
    Me.btnCancel.TabIndex = 0
    Me.btnCancel.Text = "Cancel"
    '
    'Splitter1
    '
    Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.Splitter1.Enabled = False
    Me.Splitter1.Location = New System.Drawing.Point(0, 387)
    Me.Splitter1.Name = "Splitter1"
    Me.Splitter1.Size = New System.Drawing.Size(536, 3)
    Me.Splitter1.TabIndex = 1
    Me.Splitter1.TabStop = False
    '
    'UltraTree1
    '
    Me.UltraTree1.Dock = System.Windows.Forms.DockStyle.Left
    Me.UltraTree1.Location = New System.Drawing.Point(0, 0)
    Me.UltraTree1.Name = "UltraTree1"
    Me.UltraTree1.Size = New System.Drawing.Size(304, 387)
    Me.UltraTree1.TabIndex = 2
    '
    'Splitter2
    '
    Me.Splitter2.Location = New System.Drawing.Point(304, 0)
    Me.Splitter2.MinSize = 100
    Me.Splitter2.Name = "Splitter2"
    Me.Splitter2.Size = New System.Drawing.Size(3, 387)
    Me.Splitter2.TabIndex = 3
    Me.Splitter2.TabStop = False
    '
    'UltraGrid1
    '
    Me.UltraGrid1.Cursor = System.Windows.Forms.Cursors.Default
    Me.UltraGrid1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.UltraGrid1.Location = New System.Drawing.Point(307, 0)
    Me.UltraGrid1.Name = "UltraGrid1"
    Me.UltraGrid1.Size = New System.Drawing.Size(229, 387)
    Me.UltraGrid1.TabIndex = 4
    '
    'frmSoftwareDictionary
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.CancelButton = Me.btnCancel
    Me.ClientSize = New System.Drawing.Size(536, 430)
    Me.Controls.Add(Me.UltraGrid1)
    Me.Controls.Add(Me.Splitter2)
    Me.Controls.Add(Me.UltraTree1)
    Me.Controls.Add(Me.Splitter1)
    Me.Controls.Add(Me.Panel1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.KeyPreview = True
    Me.MinimumSize = New System.Drawing.Size(392, 320)
    Me.Name = "frmSoftwareDictionary"
    Me.ShowInTaskbar = False
    Me.Text = "Local software dictionary cache"
    Me.Panel1.ResumeLayout(False)
    CType(Me.UltraTree1, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.UltraGrid1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents UltraTree1 As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents UltraGrid1 As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents btnCancel As Infragistics.Win.Misc.UltraButton
End Class
