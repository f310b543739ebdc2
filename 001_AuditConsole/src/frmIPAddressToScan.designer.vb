<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmIPAddressToScan
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnOK As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnCancel As Infragistics.Win.Misc.UltraButton
    Friend WithEvents UltraGrid1 As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnAdd As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnRemove As Infragistics.Win.Misc.UltraButton
    Friend WithEvents txtStart3 As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents txtStart2 As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents txtStart1 As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents txtEnd4 As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents txtEnd3 As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents txtEnd2 As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents txtEnd1 As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents txtStart4 As Infragistics.Win.UltraWinEditors.UltraNumericEditor

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnOK = New Infragistics.Win.Misc.UltraButton
        Me.btnCancel = New Infragistics.Win.Misc.UltraButton
        Me.UltraGrid1 = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.btnRemove = New Infragistics.Win.Misc.UltraButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.btnAdd = New Infragistics.Win.Misc.UltraButton
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtEnd4 = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.txtEnd3 = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.txtEnd2 = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.txtEnd1 = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtStart4 = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.txtStart3 = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.txtStart2 = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.txtStart1 = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        CType(Me.UltraGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.txtEnd4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtEnd3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtEnd2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtEnd1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.txtStart4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtStart3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtStart2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtStart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(280, 208)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(368, 208)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        '
        'UltraGrid1
        '
        Me.UltraGrid1.Cursor = System.Windows.Forms.Cursors.Default
        Me.UltraGrid1.Location = New System.Drawing.Point(8, 16)
        Me.UltraGrid1.Name = "UltraGrid1"
        Me.UltraGrid1.Size = New System.Drawing.Size(256, 136)
        Me.UltraGrid1.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnRemove)
        Me.GroupBox1.Controls.Add(Me.UltraGrid1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(272, 192)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Current ranges"
        '
        'btnRemove
        '
        Me.btnRemove.Enabled = False
        Me.btnRemove.Location = New System.Drawing.Point(104, 160)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.TabIndex = 1
        Me.btnRemove.Text = "Remove"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnAdd)
        Me.GroupBox2.Controls.Add(Me.GroupBox4)
        Me.GroupBox2.Controls.Add(Me.GroupBox3)
        Me.GroupBox2.Location = New System.Drawing.Point(280, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(184, 192)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Add new range"
        '
        'btnAdd
        '
        Me.btnAdd.Enabled = False
        Me.btnAdd.Location = New System.Drawing.Point(48, 160)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.TabIndex = 0
        Me.btnAdd.Text = "Add"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label4)
        Me.GroupBox4.Controls.Add(Me.Label5)
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Controls.Add(Me.txtEnd4)
        Me.GroupBox4.Controls.Add(Me.txtEnd3)
        Me.GroupBox4.Controls.Add(Me.txtEnd2)
        Me.GroupBox4.Controls.Add(Me.txtEnd1)
        Me.GroupBox4.Location = New System.Drawing.Point(8, 96)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(168, 48)
        Me.GroupBox4.TabIndex = 1
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "End address"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(120, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(8, 23)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "."
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(80, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(8, 23)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "."
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(40, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(8, 23)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "."
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'txtEnd4
        '
        Me.txtEnd4.Location = New System.Drawing.Point(128, 16)
        Me.txtEnd4.MaskInput = "nnn"
        Me.txtEnd4.MaxValue = 255
        Me.txtEnd4.MinValue = 0
        Me.txtEnd4.Name = "txtEnd4"
        Me.txtEnd4.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.txtEnd4.Size = New System.Drawing.Size(32, 21)
        Me.txtEnd4.TabIndex = 3
        '
        'txtEnd3
        '
        Me.txtEnd3.Location = New System.Drawing.Point(88, 16)
        Me.txtEnd3.MaskInput = "nnn"
        Me.txtEnd3.MaxValue = 255
        Me.txtEnd3.MinValue = 0
        Me.txtEnd3.Name = "txtEnd3"
        Me.txtEnd3.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.txtEnd3.Size = New System.Drawing.Size(32, 21)
        Me.txtEnd3.TabIndex = 2
        '
        'txtEnd2
        '
        Me.txtEnd2.Location = New System.Drawing.Point(48, 16)
        Me.txtEnd2.MaskInput = "nnn"
        Me.txtEnd2.MaxValue = 255
        Me.txtEnd2.MinValue = 0
        Me.txtEnd2.Name = "txtEnd2"
        Me.txtEnd2.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.txtEnd2.Size = New System.Drawing.Size(32, 21)
        Me.txtEnd2.TabIndex = 1
        '
        'txtEnd1
        '
        Me.txtEnd1.Location = New System.Drawing.Point(8, 16)
        Me.txtEnd1.MaskInput = "nnn"
        Me.txtEnd1.MaxValue = 255
        Me.txtEnd1.MinValue = 0
        Me.txtEnd1.Name = "txtEnd1"
        Me.txtEnd1.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.txtEnd1.Size = New System.Drawing.Size(32, 21)
        Me.txtEnd1.TabIndex = 0
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.txtStart4)
        Me.GroupBox3.Controls.Add(Me.txtStart3)
        Me.GroupBox3.Controls.Add(Me.txtStart2)
        Me.GroupBox3.Controls.Add(Me.txtStart1)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 32)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(168, 48)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Start address"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(120, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(8, 23)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "."
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(80, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(8, 23)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "."
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(40, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(8, 23)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'txtStart4
        '
        Me.txtStart4.Location = New System.Drawing.Point(128, 16)
        Me.txtStart4.MaskInput = "nnn"
        Me.txtStart4.MaxValue = 255
        Me.txtStart4.MinValue = 0
        Me.txtStart4.Name = "txtStart4"
        Me.txtStart4.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.txtStart4.Size = New System.Drawing.Size(32, 21)
        Me.txtStart4.TabIndex = 3
        '
        'txtStart3
        '
        Me.txtStart3.Location = New System.Drawing.Point(88, 16)
        Me.txtStart3.MaskInput = "nnn"
        Me.txtStart3.MaxValue = 255
        Me.txtStart3.MinValue = 0
        Me.txtStart3.Name = "txtStart3"
        Me.txtStart3.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.txtStart3.Size = New System.Drawing.Size(32, 21)
        Me.txtStart3.TabIndex = 2
        '
        'txtStart2
        '
        Me.txtStart2.Location = New System.Drawing.Point(48, 16)
        Me.txtStart2.MaskInput = "nnn"
        Me.txtStart2.MaxValue = 255
        Me.txtStart2.MinValue = 0
        Me.txtStart2.Name = "txtStart2"
        Me.txtStart2.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.txtStart2.Size = New System.Drawing.Size(32, 21)
        Me.txtStart2.TabIndex = 1
        '
        'txtStart1
        '
        Me.txtStart1.Location = New System.Drawing.Point(8, 16)
        Me.txtStart1.MaskInput = "nnn"
        Me.txtStart1.MaxValue = 255
        Me.txtStart1.MinValue = 0
        Me.txtStart1.Name = "txtStart1"
        Me.txtStart1.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.txtStart1.Size = New System.Drawing.Size(32, 21)
        Me.txtStart1.TabIndex = 0
        '
        'frmIPAddressToScan
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(466, 240)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "frmIPAddressToScan"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "IP address to scan"
        CType(Me.UltraGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.txtEnd4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtEnd3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtEnd2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtEnd1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.txtStart4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtStart3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtStart2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtStart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
