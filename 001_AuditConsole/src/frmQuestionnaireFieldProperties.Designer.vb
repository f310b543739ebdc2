Partial Class frmQuestionnaireFieldProperties
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnHelp As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnOK As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnCancel As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnReadOnly As System.Windows.Forms.RadioButton
    Friend WithEvents chkRequired As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents btnFreeText As System.Windows.Forms.RadioButton
    Friend WithEvents btnDropDownList As System.Windows.Forms.RadioButton
    Friend WithEvents btnPickOrFreeText As System.Windows.Forms.RadioButton
    Friend WithEvents btnPickOnly As System.Windows.Forms.RadioButton
    Friend WithEvents grpDropDownListOptions As System.Windows.Forms.GroupBox
    Friend WithEvents grpDropDownValues As System.Windows.Forms.GroupBox
    Friend WithEvents btnAddDropDown As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnRemoveDropDown As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnFieldDown As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnFieldUp As Infragistics.Win.Misc.UltraButton
    Friend WithEvents txtHelpComment As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents grdDropDownValues As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents txtDropDownValue As Infragistics.Win.UltraWinEditors.UltraTextEditor

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmQuestionnaireFieldProperties))
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.txtHelpComment = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.btnHelp = New Infragistics.Win.Misc.UltraButton()
        Me.btnOK = New Infragistics.Win.Misc.UltraButton()
        Me.btnCancel = New Infragistics.Win.Misc.UltraButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkRequired = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.btnFreeText = New System.Windows.Forms.RadioButton()
        Me.btnDropDownList = New System.Windows.Forms.RadioButton()
        Me.btnReadOnly = New System.Windows.Forms.RadioButton()
        Me.grpDropDownListOptions = New System.Windows.Forms.GroupBox()
        Me.btnPickOrFreeText = New System.Windows.Forms.RadioButton()
        Me.btnPickOnly = New System.Windows.Forms.RadioButton()
        Me.grdDropDownValues = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.txtDropDownValue = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.grpDropDownValues = New System.Windows.Forms.GroupBox()
        Me.btnFieldDown = New Infragistics.Win.Misc.UltraButton()
        Me.btnFieldUp = New Infragistics.Win.Misc.UltraButton()
        Me.btnRemoveDropDown = New Infragistics.Win.Misc.UltraButton()
        Me.btnAddDropDown = New Infragistics.Win.Misc.UltraButton()
        CType(Me.txtHelpComment, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.grpDropDownListOptions.SuspendLayout()
        CType(Me.grdDropDownValues, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDropDownValue, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpDropDownValues.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtHelpComment
        '
        Me.txtHelpComment.Location = New System.Drawing.Point(9, 32)
        Me.txtHelpComment.MaxLength = 255
        Me.txtHelpComment.Multiline = True
        Me.txtHelpComment.Name = "txtHelpComment"
        Me.txtHelpComment.Size = New System.Drawing.Size(416, 80)
        Me.txtHelpComment.TabIndex = 0
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(336, 352)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.TabIndex = 1
        Me.btnHelp.Text = "Help"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(176, 352)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(256, 352)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkRequired)
        Me.GroupBox1.Controls.Add(Me.btnFreeText)
        Me.GroupBox1.Controls.Add(Me.btnDropDownList)
        Me.GroupBox1.Controls.Add(Me.btnReadOnly)
        Me.GroupBox1.Controls.Add(Me.grpDropDownListOptions)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 120)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(191, 224)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Attributes"
        '
        'chkRequired
        '
        Me.chkRequired.Location = New System.Drawing.Point(16, 192)
        Me.chkRequired.Name = "chkRequired"
        Me.chkRequired.Size = New System.Drawing.Size(88, 20)
        Me.chkRequired.TabIndex = 10
        Me.chkRequired.Text = "Required"
        '
        'btnFreeText
        '
        Me.btnFreeText.Location = New System.Drawing.Point(24, 48)
        Me.btnFreeText.Name = "btnFreeText"
        Me.btnFreeText.Size = New System.Drawing.Size(136, 16)
        Me.btnFreeText.TabIndex = 2
        Me.btnFreeText.Text = "Free text"
        '
        'btnDropDownList
        '
        Me.btnDropDownList.Location = New System.Drawing.Point(24, 72)
        Me.btnDropDownList.Name = "btnDropDownList"
        Me.btnDropDownList.Size = New System.Drawing.Size(136, 16)
        Me.btnDropDownList.TabIndex = 1
        Me.btnDropDownList.Text = "Drop down list"
        '
        'btnReadOnly
        '
        Me.btnReadOnly.Location = New System.Drawing.Point(24, 24)
        Me.btnReadOnly.Name = "btnReadOnly"
        Me.btnReadOnly.Size = New System.Drawing.Size(136, 16)
        Me.btnReadOnly.TabIndex = 0
        Me.btnReadOnly.Text = "Read only"
        '
        'grpDropDownListOptions
        '
        Me.grpDropDownListOptions.Controls.Add(Me.btnPickOrFreeText)
        Me.grpDropDownListOptions.Controls.Add(Me.btnPickOnly)
        Me.grpDropDownListOptions.Location = New System.Drawing.Point(32, 104)
        Me.grpDropDownListOptions.Name = "grpDropDownListOptions"
        Me.grpDropDownListOptions.Size = New System.Drawing.Size(152, 80)
        Me.grpDropDownListOptions.TabIndex = 9
        Me.grpDropDownListOptions.TabStop = False
        Me.grpDropDownListOptions.Text = "Drop down list options"
        '
        'btnPickOrFreeText
        '
        Me.btnPickOrFreeText.Location = New System.Drawing.Point(16, 48)
        Me.btnPickOrFreeText.Name = "btnPickOrFreeText"
        Me.btnPickOrFreeText.Size = New System.Drawing.Size(120, 16)
        Me.btnPickOrFreeText.TabIndex = 2
        Me.btnPickOrFreeText.Text = "Pick or free text"
        '
        'btnPickOnly
        '
        Me.btnPickOnly.Location = New System.Drawing.Point(16, 24)
        Me.btnPickOnly.Name = "btnPickOnly"
        Me.btnPickOnly.Size = New System.Drawing.Size(120, 16)
        Me.btnPickOnly.TabIndex = 1
        Me.btnPickOnly.Text = "Pick only"
        '
        'grdDropDownValues
        '
        Me.grdDropDownValues.Cursor = System.Windows.Forms.Cursors.Default
        Me.grdDropDownValues.Location = New System.Drawing.Point(8, 56)
        Me.grdDropDownValues.Name = "grdDropDownValues"
        Me.grdDropDownValues.Size = New System.Drawing.Size(184, 128)
        Me.grdDropDownValues.TabIndex = 5
        '
        'txtDropDownValue
        '
        Me.txtDropDownValue.Location = New System.Drawing.Point(8, 24)
        Me.txtDropDownValue.MaxLength = 80
        Me.txtDropDownValue.Name = "txtDropDownValue"
        Me.txtDropDownValue.Size = New System.Drawing.Size(184, 21)
        Me.txtDropDownValue.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 23)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Help Comment"
        '
        'grpDropDownValues
        '
        Me.grpDropDownValues.Controls.Add(Me.btnFieldDown)
        Me.grpDropDownValues.Controls.Add(Me.btnFieldUp)
        Me.grpDropDownValues.Controls.Add(Me.btnRemoveDropDown)
        Me.grpDropDownValues.Controls.Add(Me.btnAddDropDown)
        Me.grpDropDownValues.Controls.Add(Me.txtDropDownValue)
        Me.grpDropDownValues.Controls.Add(Me.grdDropDownValues)
        Me.grpDropDownValues.Location = New System.Drawing.Point(200, 120)
        Me.grpDropDownValues.Name = "grpDropDownValues"
        Me.grpDropDownValues.Size = New System.Drawing.Size(224, 224)
        Me.grpDropDownValues.TabIndex = 8
        Me.grpDropDownValues.TabStop = False
        Me.grpDropDownValues.Text = "Drop down values"
        '
        'btnFieldDown
        '
        Me.btnFieldDown.Anchor = System.Windows.Forms.AnchorStyles.None
        Appearance1.Image = CType(resources.GetObject("Appearance1.Image"), Object)
        Me.btnFieldDown.Appearance = Appearance1
        Me.btnFieldDown.Enabled = False
        Me.btnFieldDown.Location = New System.Drawing.Point(192, 112)
        Me.btnFieldDown.Name = "btnFieldDown"
        Me.btnFieldDown.Size = New System.Drawing.Size(24, 23)
        Me.btnFieldDown.TabIndex = 17
        '
        'btnFieldUp
        '
        Me.btnFieldUp.Anchor = System.Windows.Forms.AnchorStyles.None
        Appearance2.Image = CType(resources.GetObject("Appearance2.Image"), Object)
        Me.btnFieldUp.Appearance = Appearance2
        Me.btnFieldUp.Enabled = False
        Me.btnFieldUp.Location = New System.Drawing.Point(192, 80)
        Me.btnFieldUp.Name = "btnFieldUp"
        Me.btnFieldUp.Size = New System.Drawing.Size(24, 23)
        Me.btnFieldUp.TabIndex = 16
        '
        'btnRemoveDropDown
        '
        Me.btnRemoveDropDown.Enabled = False
        Me.btnRemoveDropDown.Location = New System.Drawing.Point(104, 192)
        Me.btnRemoveDropDown.Name = "btnRemoveDropDown"
        Me.btnRemoveDropDown.TabIndex = 8
        Me.btnRemoveDropDown.Text = "Remove"
        '
        'btnAddDropDown
        '
        Me.btnAddDropDown.Enabled = False
        Me.btnAddDropDown.Location = New System.Drawing.Point(24, 192)
        Me.btnAddDropDown.Name = "btnAddDropDown"
        Me.btnAddDropDown.TabIndex = 7
        Me.btnAddDropDown.Text = "Add"
        '
        'frmQuestionnaireFieldProperties
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(434, 384)
        Me.Controls.Add(Me.grpDropDownValues)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.txtHelpComment)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.Name = "frmQuestionnaireFieldProperties"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Field properties"
        CType(Me.txtHelpComment, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.grpDropDownListOptions.ResumeLayout(False)
        CType(Me.grdDropDownValues, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDropDownValue, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpDropDownValues.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
