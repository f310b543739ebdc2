Partial Public Class frmAddSoftwareDictionaryRecord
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
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnOK As Infragistics.Win.Misc.UltraButton
    Friend WithEvents chkProtectPackage As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents cmbManufacture As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cmbMajorVersion As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cmbMinorVersion As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cmbPackageName As Infragistics.Win.UltraWinEditors.UltraComboEditor
    <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmbPackageName = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.cmbMinorVersion = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.cmbMajorVersion = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.cmbManufacture = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.chkProtectPackage = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnOK = New Infragistics.Win.Misc.UltraButton
        Me.btnCancel = New Infragistics.Win.Misc.UltraButton
        Me.GroupBox1.SuspendLayout()
        CType(Me.cmbPackageName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbMinorVersion, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbMajorVersion, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbManufacture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmbPackageName)
        Me.GroupBox1.Controls.Add(Me.cmbMinorVersion)
        Me.GroupBox1.Controls.Add(Me.cmbMajorVersion)
        Me.GroupBox1.Controls.Add(Me.cmbManufacture)
        Me.GroupBox1.Controls.Add(Me.chkProtectPackage)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.btnOK)
        Me.GroupBox1.Controls.Add(Me.btnCancel)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(456, 192)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "General package information"
        '
        'cmbPackageName
        '
        Me.cmbPackageName.Location = New System.Drawing.Point(120, 56)
        Me.cmbPackageName.Name = "cmbPackageName"
        Me.cmbPackageName.Size = New System.Drawing.Size(320, 21)
        Me.cmbPackageName.TabIndex = 1
        '
        'cmbMinorVersion
        '
        Me.cmbMinorVersion.Location = New System.Drawing.Point(120, 120)
        Me.cmbMinorVersion.Name = "cmbMinorVersion"
        Me.cmbMinorVersion.Size = New System.Drawing.Size(320, 21)
        Me.cmbMinorVersion.TabIndex = 3
        '
        'cmbMajorVersion
        '
        Me.cmbMajorVersion.Location = New System.Drawing.Point(120, 88)
        Me.cmbMajorVersion.Name = "cmbMajorVersion"
        Me.cmbMajorVersion.Size = New System.Drawing.Size(320, 21)
        Me.cmbMajorVersion.TabIndex = 2
        '
        'cmbManufacture
        '
        Me.cmbManufacture.Location = New System.Drawing.Point(120, 24)
        Me.cmbManufacture.Name = "cmbManufacture"
        Me.cmbManufacture.Size = New System.Drawing.Size(320, 21)
        Me.cmbManufacture.TabIndex = 0
        '
        'chkProtectPackage
        '
        Me.chkProtectPackage.Location = New System.Drawing.Point(112, 152)
        Me.chkProtectPackage.Name = "chkProtectPackage"
        Me.chkProtectPackage.TabIndex = 4
        Me.chkProtectPackage.Text = "Protect package"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(16, 56)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 23)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Package name"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 88)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 23)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Major version"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 120)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 23)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Minor version"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 23)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Vendor"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnOK
        '
        Me.btnOK.Enabled = False
        Me.btnOK.Location = New System.Drawing.Point(280, 160)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(368, 160)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        '
        'frmAddSoftwareDictionaryRecord
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(474, 208)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.Name = "frmAddSoftwareDictionaryRecord"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Add software package information"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.cmbPackageName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbMinorVersion, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbMajorVersion, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbManufacture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
