<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSoftwareLicense
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.dteFromDate = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
        Me.dteToDate = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtNumLicenses = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.cmbLicenseType = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtComment = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtInfo2 = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtInfo3 = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtInfo1 = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtLicensee = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtLicenseSerialNum = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtVendor = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtVersions = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtName = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.btnDelete = New Infragistics.Win.Misc.UltraButton
        Me.UltraTree1 = New Infragistics.Win.UltraWinTree.UltraTree
        Me.btnAdd = New Infragistics.Win.Misc.UltraButton
        Me.UltraGrid1 = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.btnOK = New Infragistics.Win.Misc.UltraButton
        Me.btnCancel = New Infragistics.Win.Misc.UltraButton
        Me.btnHelp = New Infragistics.Win.Misc.UltraButton
        Me.UltraStatusBar1 = New Infragistics.Win.UltraWinStatusBar.UltraStatusBar
        Me.GroupBox1.SuspendLayout()
        CType(Me.dteFromDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dteToDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNumLicenses, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbLicenseType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtComment, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtInfo2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtInfo3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtInfo1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLicensee, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLicenseSerialNum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtVendor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtVersions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.UltraTree1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.dteFromDate)
        Me.GroupBox1.Controls.Add(Me.dteToDate)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.txtNumLicenses)
        Me.GroupBox1.Controls.Add(Me.cmbLicenseType)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.txtComment)
        Me.GroupBox1.Controls.Add(Me.txtInfo2)
        Me.GroupBox1.Controls.Add(Me.txtInfo3)
        Me.GroupBox1.Controls.Add(Me.txtInfo1)
        Me.GroupBox1.Controls.Add(Me.txtLicensee)
        Me.GroupBox1.Controls.Add(Me.txtLicenseSerialNum)
        Me.GroupBox1.Controls.Add(Me.txtVendor)
        Me.GroupBox1.Controls.Add(Me.txtVersions)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtName)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(592, 408)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Enter license details below"
        '
        'dteFromDate
        '
        Me.dteFromDate.Location = New System.Drawing.Point(128, 192)
        Me.dteFromDate.Name = "dteFromDate"
        Me.dteFromDate.Size = New System.Drawing.Size(88, 21)
        Me.dteFromDate.TabIndex = 7
        '
        'dteToDate
        '
        Me.dteToDate.Location = New System.Drawing.Point(224, 192)
        Me.dteToDate.Name = "dteToDate"
        Me.dteToDate.Size = New System.Drawing.Size(88, 21)
        Me.dteToDate.TabIndex = 8
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 192)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(112, 23)
        Me.Label5.TabIndex = 30
        Me.Label5.Text = "From/to dates"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNumLicenses
        '
        Me.txtNumLicenses.Location = New System.Drawing.Point(128, 120)
        Me.txtNumLicenses.MaskInput = "nnnnnnnnn"
        Me.txtNumLicenses.MaxValue = 999999999
        Me.txtNumLicenses.MinValue = 0
        Me.txtNumLicenses.Name = "txtNumLicenses"
        Me.txtNumLicenses.PromptChar = " "c
        Me.txtNumLicenses.Size = New System.Drawing.Size(184, 21)
        Me.txtNumLicenses.TabIndex = 4
        '
        'cmbLicenseType
        '
        Me.cmbLicenseType.Location = New System.Drawing.Point(128, 96)
        Me.cmbLicenseType.MaxLength = 50
        Me.cmbLicenseType.Name = "cmbLicenseType"
        Me.cmbLicenseType.Size = New System.Drawing.Size(184, 21)
        Me.cmbLicenseType.TabIndex = 3
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(8, 296)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(112, 23)
        Me.Label12.TabIndex = 22
        Me.Label12.Text = "Comments"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtComment
        '
        Me.txtComment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtComment.Location = New System.Drawing.Point(128, 296)
        Me.txtComment.MaxLength = 255
        Me.txtComment.Multiline = True
        Me.txtComment.Name = "txtComment"
        Me.txtComment.Size = New System.Drawing.Size(184, 104)
        Me.txtComment.TabIndex = 12
        '
        'txtInfo2
        '
        Me.txtInfo2.Location = New System.Drawing.Point(128, 240)
        Me.txtInfo2.MaxLength = 50
        Me.txtInfo2.Name = "txtInfo2"
        Me.txtInfo2.Size = New System.Drawing.Size(184, 21)
        Me.txtInfo2.TabIndex = 10
        '
        'txtInfo3
        '
        Me.txtInfo3.Location = New System.Drawing.Point(128, 264)
        Me.txtInfo3.MaxLength = 50
        Me.txtInfo3.Name = "txtInfo3"
        Me.txtInfo3.Size = New System.Drawing.Size(184, 21)
        Me.txtInfo3.TabIndex = 11
        '
        'txtInfo1
        '
        Me.txtInfo1.Location = New System.Drawing.Point(128, 216)
        Me.txtInfo1.MaxLength = 50
        Me.txtInfo1.Name = "txtInfo1"
        Me.txtInfo1.Size = New System.Drawing.Size(184, 21)
        Me.txtInfo1.TabIndex = 9
        '
        'txtLicensee
        '
        Me.txtLicensee.Location = New System.Drawing.Point(128, 168)
        Me.txtLicensee.MaxLength = 50
        Me.txtLicensee.Name = "txtLicensee"
        Me.txtLicensee.Size = New System.Drawing.Size(184, 21)
        Me.txtLicensee.TabIndex = 6
        '
        'txtLicenseSerialNum
        '
        Me.txtLicenseSerialNum.Location = New System.Drawing.Point(128, 72)
        Me.txtLicenseSerialNum.MaxLength = 50
        Me.txtLicenseSerialNum.Name = "txtLicenseSerialNum"
        Me.txtLicenseSerialNum.Size = New System.Drawing.Size(184, 21)
        Me.txtLicenseSerialNum.TabIndex = 2
        '
        'txtVendor
        '
        Me.txtVendor.Location = New System.Drawing.Point(128, 24)
        Me.txtVendor.MaxLength = 50
        Me.txtVendor.Name = "txtVendor"
        Me.txtVendor.Size = New System.Drawing.Size(184, 21)
        Me.txtVendor.TabIndex = 0
        '
        'txtVersions
        '
        Me.txtVersions.Location = New System.Drawing.Point(128, 144)
        Me.txtVersions.MaxLength = 50
        Me.txtVersions.Name = "txtVersions"
        Me.txtVersions.Size = New System.Drawing.Size(184, 21)
        Me.txtVersions.TabIndex = 5
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(8, 24)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(112, 23)
        Me.Label11.TabIndex = 12
        Me.Label11.Text = "Vendor"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(8, 144)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(112, 23)
        Me.Label10.TabIndex = 11
        Me.Label10.Text = "Versions"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(8, 96)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(112, 23)
        Me.Label9.TabIndex = 10
        Me.Label9.Text = "License type"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 120)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(112, 23)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "Num licenses"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(8, 72)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(112, 23)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "License/serial num"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 168)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(112, 23)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "Licensee"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 216)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(112, 23)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Info 1"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 240)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(112, 23)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Info 2"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 264)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(112, 23)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Info 3"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(128, 48)
        Me.txtName.MaxLength = 50
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(184, 21)
        Me.txtName.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 23)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Name"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.btnDelete)
        Me.GroupBox2.Controls.Add(Me.UltraTree1)
        Me.GroupBox2.Controls.Add(Me.btnAdd)
        Me.GroupBox2.Controls.Add(Me.UltraGrid1)
        Me.GroupBox2.Location = New System.Drawing.Point(320, 16)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(264, 384)
        Me.GroupBox2.TabIndex = 13
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Choose items to associate with license"
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Enabled = False
        Me.btnDelete.Location = New System.Drawing.Point(96, 216)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.TabIndex = 1
        Me.btnDelete.Text = "Remove"
        '
        'UltraTree1
        '
        Me.UltraTree1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UltraTree1.Location = New System.Drawing.Point(8, 24)
        Me.UltraTree1.Name = "UltraTree1"
        Me.UltraTree1.Size = New System.Drawing.Size(248, 184)
        Me.UltraTree1.TabIndex = 0
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.Enabled = False
        Me.btnAdd.Location = New System.Drawing.Point(176, 216)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.TabIndex = 2
        Me.btnAdd.Text = "Add"
        '
        'UltraGrid1
        '
        Me.UltraGrid1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UltraGrid1.Cursor = System.Windows.Forms.Cursors.Default
        Me.UltraGrid1.Location = New System.Drawing.Point(8, 248)
        Me.UltraGrid1.Name = "UltraGrid1"
        Me.UltraGrid1.Size = New System.Drawing.Size(248, 128)
        Me.UltraGrid1.TabIndex = 3
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Enabled = False
        Me.btnOK.Location = New System.Drawing.Point(344, 424)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 1
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(424, 424)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Close"
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.Location = New System.Drawing.Point(504, 424)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.TabIndex = 3
        Me.btnHelp.Text = "Help"
        '
        'UltraStatusBar1
        '
        Me.UltraStatusBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UltraStatusBar1.Dock = System.Windows.Forms.DockStyle.None
        Me.UltraStatusBar1.Location = New System.Drawing.Point(0, 424)
        Me.UltraStatusBar1.Name = "UltraStatusBar1"
        Me.UltraStatusBar1.Size = New System.Drawing.Size(336, 32)
        Me.UltraStatusBar1.TabIndex = 0
        '
        'frmSoftwareLicense
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(608, 456)
        Me.Controls.Add(Me.UltraStatusBar1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(616, 482)
        Me.Name = "frmSoftwareLicense"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.dteFromDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dteToDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNumLicenses, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbLicenseType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtComment, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtInfo2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtInfo3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtInfo1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLicensee, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLicenseSerialNum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVendor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVersions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.UltraTree1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtName As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtVersions As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtVendor As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtLicenseSerialNum As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtLicensee As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtComment As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents btnAdd As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnOK As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnCancel As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnHelp As Infragistics.Win.Misc.UltraButton
    Friend WithEvents UltraTree1 As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents UltraGrid1 As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents cmbLicenseType As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents txtNumLicenses As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents UltraStatusBar1 As Infragistics.Win.UltraWinStatusBar.UltraStatusBar
    Friend WithEvents btnDelete As Infragistics.Win.Misc.UltraButton
    Friend WithEvents txtInfo2 As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtInfo3 As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtInfo1 As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents dteFromDate As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
    Friend WithEvents dteToDate As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
