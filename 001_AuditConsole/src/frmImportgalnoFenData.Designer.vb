<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportgalnoFenData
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
    Friend WithEvents btnCancel As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnSelectDatabase As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnImport As Infragistics.Win.Misc.UltraButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnHelp As Infragistics.Win.Misc.UltraButton
    Friend WithEvents lblDataSource1 As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents lblDataSource2 As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents chkResolveUnmatchedSoftware As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnSelectDatabase = New Infragistics.Win.Misc.UltraButton
        Me.btnCancel = New Infragistics.Win.Misc.UltraButton
        Me.btnImport = New Infragistics.Win.Misc.UltraButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.chkResolveUnmatchedSoftware = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.lblDataSource2 = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.lblDataSource1 = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.btnHelp = New Infragistics.Win.Misc.UltraButton
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.lblDataSource2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblDataSource1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnSelectDatabase
        '
        Me.btnSelectDatabase.Location = New System.Drawing.Point(344, 80)
        Me.btnSelectDatabase.Name = "btnSelectDatabase"
        Me.btnSelectDatabase.Size = New System.Drawing.Size(112, 23)
        Me.btnSelectDatabase.TabIndex = 0
        Me.btnSelectDatabase.Text = "Select database"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(312, 216)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        '
        'btnImport
        '
        Me.btnImport.Enabled = False
        Me.btnImport.Location = New System.Drawing.Point(232, 216)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.TabIndex = 0
        Me.btnImport.Text = "Import"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(475, 80)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(456, 64)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "This feature imports assets, software licenses and user-defined software dictiona" & _
            "ry entries from v6.3.4 databases. An import record is written automatically to t" & _
            "he \galnoFen v7\ folder. Only import to a new, empty database for best performan" & _
            "ce."
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkResolveUnmatchedSoftware)
        Me.GroupBox2.Controls.Add(Me.lblDataSource2)
        Me.GroupBox2.Controls.Add(Me.lblDataSource1)
        Me.GroupBox2.Controls.Add(Me.btnSelectDatabase)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 96)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(471, 112)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Database to import"
        '
        'chkResolveUnmatchedSoftware
        '
        Me.chkResolveUnmatchedSoftware.Checked = True
        Me.chkResolveUnmatchedSoftware.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkResolveUnmatchedSoftware.Location = New System.Drawing.Point(40, 80)
        Me.chkResolveUnmatchedSoftware.Name = "chkResolveUnmatchedSoftware"
        Me.chkResolveUnmatchedSoftware.Size = New System.Drawing.Size(272, 20)
        Me.chkResolveUnmatchedSoftware.TabIndex = 5
        Me.chkResolveUnmatchedSoftware.Text = "Resolve unmatched software after import"
        '
        'lblDataSource2
        '
        Me.lblDataSource2.Location = New System.Drawing.Point(8, 48)
        Me.lblDataSource2.Name = "lblDataSource2"
        Me.lblDataSource2.ReadOnly = True
        Me.lblDataSource2.Size = New System.Drawing.Size(456, 21)
        Me.lblDataSource2.TabIndex = 4
        Me.lblDataSource2.TabStop = False
        '
        'lblDataSource1
        '
        Me.lblDataSource1.Location = New System.Drawing.Point(8, 24)
        Me.lblDataSource1.Name = "lblDataSource1"
        Me.lblDataSource1.ReadOnly = True
        Me.lblDataSource1.Size = New System.Drawing.Size(456, 21)
        Me.lblDataSource1.TabIndex = 2
        Me.lblDataSource1.TabStop = False
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(392, 216)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.TabIndex = 2
        Me.btnHelp.Text = "Help"
        '
        'frmImportgalnoFenData
        '
        Me.AcceptButton = Me.btnImport
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(482, 248)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.GroupBox2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmImportgalnoFenData"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Import galnoFen v6 database"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.lblDataSource2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblDataSource1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
