Partial Class frmPageSetup
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
		End If
		MyBase.Dispose(disposing)
	End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

	Friend WithEvents UltraTabControl1 As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents btnCancel As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnOK As Infragistics.Win.Misc.UltraButton
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl3 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbtnportrait As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rbtnLandscape As System.Windows.Forms.RadioButton
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboPaperSource As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cboPageSize As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents txtScaleing As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtMarginLeft As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents txtMarginTop As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents txtMarginRight As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents txtMarginBottom As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents btnPrintPreview1 As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnPrint1 As Infragistics.Win.Misc.UltraButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents txtMarginFooter As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents txtMarginHeader As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents chkHeader As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents btnHeaderBrowse As Infragistics.Win.Misc.UltraButton
    Friend WithEvents chkHeaderText As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkFooterText As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents btnFooterBrowse As Infragistics.Win.Misc.UltraButton
    Friend WithEvents chkFooter As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents cbFooterVert As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents txtFooter As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents cbHeaderVert As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cbHeaderHoz As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents txtHeader As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents lblFooterVertAlign As System.Windows.Forms.Label
    Friend WithEvents lblFooterHorizAlign As System.Windows.Forms.Label
    Friend WithEvents lblFooterTextLogo As System.Windows.Forms.Label
    Friend WithEvents lblHeaderVertAlign As System.Windows.Forms.Label
    Friend WithEvents lblHeaderHorizAlign As System.Windows.Forms.Label
    Friend WithEvents lblHeaderTextLogo As System.Windows.Forms.Label
    Friend WithEvents cbFooterHoz As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents UltraPictureBox1 As Infragistics.Win.UltraWinEditors.UltraPictureBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim SpinEditorButton1 As Infragistics.Win.UltraWinEditors.SpinEditorButton = New Infragistics.Win.UltraWinEditors.SpinEditorButton
        Dim SpinEditorButton2 As Infragistics.Win.UltraWinEditors.SpinEditorButton = New Infragistics.Win.UltraWinEditors.SpinEditorButton
        Dim SpinEditorButton3 As Infragistics.Win.UltraWinEditors.SpinEditorButton = New Infragistics.Win.UltraWinEditors.SpinEditorButton
        Dim SpinEditorButton4 As Infragistics.Win.UltraWinEditors.SpinEditorButton = New Infragistics.Win.UltraWinEditors.SpinEditorButton
        Dim SpinEditorButton5 As Infragistics.Win.UltraWinEditors.SpinEditorButton = New Infragistics.Win.UltraWinEditors.SpinEditorButton
        Dim SpinEditorButton6 As Infragistics.Win.UltraWinEditors.SpinEditorButton = New Infragistics.Win.UltraWinEditors.SpinEditorButton
        Dim SpinEditorButton7 As Infragistics.Win.UltraWinEditors.SpinEditorButton = New Infragistics.Win.UltraWinEditors.SpinEditorButton
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmPageSetup))
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.cboPaperSource = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.cboPageSize = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.txtScaleing = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.Label7 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rbtnLandscape = New System.Windows.Forms.RadioButton
        Me.rbtnportrait = New System.Windows.Forms.RadioButton
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.UltraPictureBox1 = New Infragistics.Win.UltraWinEditors.UltraPictureBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtMarginFooter = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.txtMarginHeader = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtMarginLeft = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.txtMarginTop = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.txtMarginRight = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.txtMarginBottom = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.UltraTabPageControl3 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.lblFooterVertAlign = New System.Windows.Forms.Label
        Me.cbFooterVert = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.lblFooterHorizAlign = New System.Windows.Forms.Label
        Me.cbFooterHoz = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.chkFooterText = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.btnFooterBrowse = New Infragistics.Win.Misc.UltraButton
        Me.chkFooter = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.lblFooterTextLogo = New System.Windows.Forms.Label
        Me.txtFooter = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.lblHeaderVertAlign = New System.Windows.Forms.Label
        Me.cbHeaderVert = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.lblHeaderHorizAlign = New System.Windows.Forms.Label
        Me.cbHeaderHoz = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.chkHeaderText = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.btnHeaderBrowse = New Infragistics.Win.Misc.UltraButton
        Me.chkHeader = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.lblHeaderTextLogo = New System.Windows.Forms.Label
        Me.txtHeader = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.btnPrintPreview1 = New Infragistics.Win.Misc.UltraButton
        Me.btnPrint1 = New Infragistics.Win.Misc.UltraButton
        Me.UltraTabControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.btnCancel = New Infragistics.Win.Misc.UltraButton
        Me.btnOK = New Infragistics.Win.Misc.UltraButton
        Me.UltraTabPageControl1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.cboPaperSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboPageSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.txtScaleing, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.UltraTabPageControl2.SuspendLayout()
        CType(Me.txtMarginFooter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMarginHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMarginLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMarginTop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMarginRight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMarginBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.cbFooterVert, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbFooterHoz, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFooter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        CType(Me.cbHeaderVert, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbHeaderHoz, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.GroupBox3)
        Me.UltraTabPageControl1.Controls.Add(Me.GroupBox2)
        Me.UltraTabPageControl1.Controls.Add(Me.GroupBox1)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(500, 278)
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.cboPaperSource)
        Me.GroupBox3.Controls.Add(Me.cboPageSize)
        Me.GroupBox3.Location = New System.Drawing.Point(16, 168)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(472, 104)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Paper"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(8, 56)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(112, 23)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Paper source:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(8, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(104, 23)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Paper size:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboPaperSource
        '
        Me.cboPaperSource.Location = New System.Drawing.Point(120, 53)
        Me.cboPaperSource.Name = "cboPaperSource"
        Me.cboPaperSource.Size = New System.Drawing.Size(280, 21)
        Me.cboPaperSource.TabIndex = 3
        '
        'cboPageSize
        '
        Me.cboPageSize.Location = New System.Drawing.Point(120, 21)
        Me.cboPageSize.Name = "cboPageSize"
        Me.cboPageSize.Size = New System.Drawing.Size(280, 21)
        Me.cboPageSize.TabIndex = 1
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.txtScaleing)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Location = New System.Drawing.Point(16, 88)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(472, 80)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Scaling"
        '
        'txtScaleing
        '
        Me.txtScaleing.ButtonsRight.Add(SpinEditorButton1)
        Me.txtScaleing.Location = New System.Drawing.Point(392, 32)
        Me.txtScaleing.MaskInput = "nnn"
        Me.txtScaleing.MaxValue = 999
        Me.txtScaleing.MinValue = 0
        Me.txtScaleing.Name = "txtScaleing"
        Me.txtScaleing.PromptChar = " "C
        Me.txtScaleing.Size = New System.Drawing.Size(64, 21)
        Me.txtScaleing.TabIndex = 1
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(16, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(368, 48)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Limit the number of physical pages that a report may span (Use 0 to span as many " & _
            "pages as required)"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.rbtnLandscape)
        Me.GroupBox1.Controls.Add(Me.rbtnportrait)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(472, 72)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Orientation"
        '
        'rbtnLandscape
        '
        Me.rbtnLandscape.Location = New System.Drawing.Point(216, 24)
        Me.rbtnLandscape.Name = "rbtnLandscape"
        Me.rbtnLandscape.TabIndex = 1
        Me.rbtnLandscape.Text = "Landscape"
        '
        'rbtnportrait
        '
        Me.rbtnportrait.Location = New System.Drawing.Point(64, 24)
        Me.rbtnportrait.Name = "rbtnportrait"
        Me.rbtnportrait.TabIndex = 0
        Me.rbtnportrait.Text = "Portrait"
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.UltraPictureBox1)
        Me.UltraTabPageControl2.Controls.Add(Me.Label9)
        Me.UltraTabPageControl2.Controls.Add(Me.Label8)
        Me.UltraTabPageControl2.Controls.Add(Me.txtMarginFooter)
        Me.UltraTabPageControl2.Controls.Add(Me.txtMarginHeader)
        Me.UltraTabPageControl2.Controls.Add(Me.Label4)
        Me.UltraTabPageControl2.Controls.Add(Me.Label3)
        Me.UltraTabPageControl2.Controls.Add(Me.Label2)
        Me.UltraTabPageControl2.Controls.Add(Me.Label1)
        Me.UltraTabPageControl2.Controls.Add(Me.txtMarginLeft)
        Me.UltraTabPageControl2.Controls.Add(Me.txtMarginTop)
        Me.UltraTabPageControl2.Controls.Add(Me.txtMarginRight)
        Me.UltraTabPageControl2.Controls.Add(Me.txtMarginBottom)
        Me.UltraTabPageControl2.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        Me.UltraTabPageControl2.Size = New System.Drawing.Size(500, 278)
        '
        'UltraPictureBox1
        '
        Me.UltraPictureBox1.BorderShadowColor = System.Drawing.Color.Empty
        Me.UltraPictureBox1.BorderStyle = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.UltraPictureBox1.Location = New System.Drawing.Point(136, 64)
        Me.UltraPictureBox1.Name = "UltraPictureBox1"
        Me.UltraPictureBox1.Size = New System.Drawing.Size(120, 152)
        Me.UltraPictureBox1.TabIndex = 17
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(264, 224)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(56, 23)
        Me.Label9.TabIndex = 16
        Me.Label9.Text = "Footer:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Location = New System.Drawing.Point(264, 8)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(56, 23)
        Me.Label8.TabIndex = 15
        Me.Label8.Text = "Header:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtMarginFooter
        '
        Me.txtMarginFooter.ButtonsRight.Add(SpinEditorButton2)
        Me.txtMarginFooter.Location = New System.Drawing.Point(280, 248)
        Me.txtMarginFooter.MaskInput = "nnn"
        Me.txtMarginFooter.MaxValue = 999
        Me.txtMarginFooter.MinValue = 1
        Me.txtMarginFooter.Name = "txtMarginFooter"
        Me.txtMarginFooter.PromptChar = " "C
        Me.txtMarginFooter.Size = New System.Drawing.Size(56, 21)
        Me.txtMarginFooter.TabIndex = 5
        '
        'txtMarginHeader
        '
        Me.txtMarginHeader.ButtonsRight.Add(SpinEditorButton3)
        Me.txtMarginHeader.Location = New System.Drawing.Point(280, 32)
        Me.txtMarginHeader.MaskInput = "nnn"
        Me.txtMarginHeader.MaxValue = 999
        Me.txtMarginHeader.MinValue = 1
        Me.txtMarginHeader.Name = "txtMarginHeader"
        Me.txtMarginHeader.PromptChar = " "C
        Me.txtMarginHeader.Size = New System.Drawing.Size(56, 21)
        Me.txtMarginHeader.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(168, 224)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 23)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Bottom:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(264, 120)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 23)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Right:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(168, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 23)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Top:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(64, 120)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 23)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Left:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtMarginLeft
        '
        Me.txtMarginLeft.ButtonsRight.Add(SpinEditorButton4)
        Me.txtMarginLeft.Location = New System.Drawing.Point(56, 144)
        Me.txtMarginLeft.MaskInput = "nnn"
        Me.txtMarginLeft.MaxValue = 999
        Me.txtMarginLeft.MinValue = 1
        Me.txtMarginLeft.Name = "txtMarginLeft"
        Me.txtMarginLeft.PromptChar = " "C
        Me.txtMarginLeft.Size = New System.Drawing.Size(56, 21)
        Me.txtMarginLeft.TabIndex = 2
        '
        'txtMarginTop
        '
        Me.txtMarginTop.ButtonsRight.Add(SpinEditorButton5)
        Me.txtMarginTop.Location = New System.Drawing.Point(168, 32)
        Me.txtMarginTop.MaskInput = "nnn"
        Me.txtMarginTop.MaxValue = 999
        Me.txtMarginTop.MinValue = 1
        Me.txtMarginTop.Name = "txtMarginTop"
        Me.txtMarginTop.PromptChar = " "C
        Me.txtMarginTop.Size = New System.Drawing.Size(56, 21)
        Me.txtMarginTop.TabIndex = 0
        '
        'txtMarginRight
        '
        Me.txtMarginRight.ButtonsRight.Add(SpinEditorButton6)
        Me.txtMarginRight.Location = New System.Drawing.Point(280, 144)
        Me.txtMarginRight.MaskInput = "nnn"
        Me.txtMarginRight.MaxValue = 999
        Me.txtMarginRight.MinValue = 1
        Me.txtMarginRight.Name = "txtMarginRight"
        Me.txtMarginRight.PromptChar = " "C
        Me.txtMarginRight.Size = New System.Drawing.Size(56, 21)
        Me.txtMarginRight.TabIndex = 3
        '
        'txtMarginBottom
        '
        Me.txtMarginBottom.ButtonsRight.Add(SpinEditorButton7)
        Me.txtMarginBottom.Location = New System.Drawing.Point(168, 248)
        Me.txtMarginBottom.MaskInput = "nnn"
        Me.txtMarginBottom.MaxValue = 999
        Me.txtMarginBottom.MinValue = 1
        Me.txtMarginBottom.Name = "txtMarginBottom"
        Me.txtMarginBottom.PromptChar = " "C
        Me.txtMarginBottom.Size = New System.Drawing.Size(56, 21)
        Me.txtMarginBottom.TabIndex = 4
        '
        'UltraTabPageControl3
        '
        Me.UltraTabPageControl3.Controls.Add(Me.GroupBox5)
        Me.UltraTabPageControl3.Controls.Add(Me.GroupBox4)
        Me.UltraTabPageControl3.Location = New System.Drawing.Point(2, 24)
        Me.UltraTabPageControl3.Name = "UltraTabPageControl3"
        Me.UltraTabPageControl3.Size = New System.Drawing.Size(500, 278)
        '
        'GroupBox5
        '
        Me.GroupBox5.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox5.Controls.Add(Me.lblFooterVertAlign)
        Me.GroupBox5.Controls.Add(Me.cbFooterVert)
        Me.GroupBox5.Controls.Add(Me.lblFooterHorizAlign)
        Me.GroupBox5.Controls.Add(Me.cbFooterHoz)
        Me.GroupBox5.Controls.Add(Me.chkFooterText)
        Me.GroupBox5.Controls.Add(Me.btnFooterBrowse)
        Me.GroupBox5.Controls.Add(Me.chkFooter)
        Me.GroupBox5.Controls.Add(Me.lblFooterTextLogo)
        Me.GroupBox5.Controls.Add(Me.txtFooter)
        Me.GroupBox5.Location = New System.Drawing.Point(8, 144)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(488, 128)
        Me.GroupBox5.TabIndex = 5
        Me.GroupBox5.TabStop = False
        '
        'lblFooterVertAlign
        '
        Me.lblFooterVertAlign.Location = New System.Drawing.Point(259, 89)
        Me.lblFooterVertAlign.Name = "lblFooterVertAlign"
        Me.lblFooterVertAlign.Size = New System.Drawing.Size(104, 23)
        Me.lblFooterVertAlign.TabIndex = 28
        Me.lblFooterVertAlign.Text = "Vertical Align"
        Me.lblFooterVertAlign.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbFooterVert
        '
        Me.cbFooterVert.Location = New System.Drawing.Point(371, 89)
        Me.cbFooterVert.Name = "cbFooterVert"
        Me.cbFooterVert.Size = New System.Drawing.Size(104, 21)
        Me.cbFooterVert.TabIndex = 3
        '
        'lblFooterHorizAlign
        '
        Me.lblFooterHorizAlign.Location = New System.Drawing.Point(19, 89)
        Me.lblFooterHorizAlign.Name = "lblFooterHorizAlign"
        Me.lblFooterHorizAlign.Size = New System.Drawing.Size(104, 23)
        Me.lblFooterHorizAlign.TabIndex = 26
        Me.lblFooterHorizAlign.Text = "Horizontal Align"
        Me.lblFooterHorizAlign.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbFooterHoz
        '
        Me.cbFooterHoz.Location = New System.Drawing.Point(131, 89)
        Me.cbFooterHoz.Name = "cbFooterHoz"
        Me.cbFooterHoz.Size = New System.Drawing.Size(104, 21)
        Me.cbFooterHoz.TabIndex = 2
        '
        'chkFooterText
        '
        Me.chkFooterText.Checked = True
        Me.chkFooterText.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFooterText.Location = New System.Drawing.Point(131, 17)
        Me.chkFooterText.Name = "chkFooterText"
        Me.chkFooterText.TabIndex = 24
        Me.chkFooterText.Text = "Text"
        '
        'btnFooterBrowse
        '
        Me.btnFooterBrowse.Location = New System.Drawing.Point(403, 17)
        Me.btnFooterBrowse.Name = "btnFooterBrowse"
        Me.btnFooterBrowse.TabIndex = 1
        Me.btnFooterBrowse.Text = "Browse"
        '
        'chkFooter
        '
        Me.chkFooter.Checked = True
        Me.chkFooter.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFooter.Location = New System.Drawing.Point(11, 17)
        Me.chkFooter.Name = "chkFooter"
        Me.chkFooter.Size = New System.Drawing.Size(112, 20)
        Me.chkFooter.TabIndex = 22
        Me.chkFooter.Text = "Footer"
        '
        'lblFooterTextLogo
        '
        Me.lblFooterTextLogo.Location = New System.Drawing.Point(19, 49)
        Me.lblFooterTextLogo.Name = "lblFooterTextLogo"
        Me.lblFooterTextLogo.Size = New System.Drawing.Size(104, 23)
        Me.lblFooterTextLogo.TabIndex = 21
        Me.lblFooterTextLogo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtFooter
        '
        Me.txtFooter.Location = New System.Drawing.Point(131, 49)
        Me.txtFooter.Name = "txtFooter"
        Me.txtFooter.Size = New System.Drawing.Size(344, 21)
        Me.txtFooter.TabIndex = 0
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox4.Controls.Add(Me.lblHeaderVertAlign)
        Me.GroupBox4.Controls.Add(Me.cbHeaderVert)
        Me.GroupBox4.Controls.Add(Me.lblHeaderHorizAlign)
        Me.GroupBox4.Controls.Add(Me.cbHeaderHoz)
        Me.GroupBox4.Controls.Add(Me.chkHeaderText)
        Me.GroupBox4.Controls.Add(Me.btnHeaderBrowse)
        Me.GroupBox4.Controls.Add(Me.chkHeader)
        Me.GroupBox4.Controls.Add(Me.lblHeaderTextLogo)
        Me.GroupBox4.Controls.Add(Me.txtHeader)
        Me.GroupBox4.Location = New System.Drawing.Point(8, 16)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(488, 128)
        Me.GroupBox4.TabIndex = 4
        Me.GroupBox4.TabStop = False
        '
        'lblHeaderVertAlign
        '
        Me.lblHeaderVertAlign.Location = New System.Drawing.Point(256, 88)
        Me.lblHeaderVertAlign.Name = "lblHeaderVertAlign"
        Me.lblHeaderVertAlign.Size = New System.Drawing.Size(104, 23)
        Me.lblHeaderVertAlign.TabIndex = 19
        Me.lblHeaderVertAlign.Text = "Vertical Align"
        Me.lblHeaderVertAlign.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbHeaderVert
        '
        Me.cbHeaderVert.Location = New System.Drawing.Point(368, 88)
        Me.cbHeaderVert.Name = "cbHeaderVert"
        Me.cbHeaderVert.Size = New System.Drawing.Size(104, 21)
        Me.cbHeaderVert.TabIndex = 4
        '
        'lblHeaderHorizAlign
        '
        Me.lblHeaderHorizAlign.Location = New System.Drawing.Point(16, 88)
        Me.lblHeaderHorizAlign.Name = "lblHeaderHorizAlign"
        Me.lblHeaderHorizAlign.Size = New System.Drawing.Size(104, 23)
        Me.lblHeaderHorizAlign.TabIndex = 17
        Me.lblHeaderHorizAlign.Text = "Horizontal Align"
        Me.lblHeaderHorizAlign.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbHeaderHoz
        '
        Me.cbHeaderHoz.Location = New System.Drawing.Point(128, 88)
        Me.cbHeaderHoz.Name = "cbHeaderHoz"
        Me.cbHeaderHoz.Size = New System.Drawing.Size(104, 21)
        Me.cbHeaderHoz.TabIndex = 3
        '
        'chkHeaderText
        '
        Me.chkHeaderText.Checked = True
        Me.chkHeaderText.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkHeaderText.Location = New System.Drawing.Point(128, 16)
        Me.chkHeaderText.Name = "chkHeaderText"
        Me.chkHeaderText.TabIndex = 15
        Me.chkHeaderText.Text = "Text"
        '
        'btnHeaderBrowse
        '
        Me.btnHeaderBrowse.Location = New System.Drawing.Point(400, 16)
        Me.btnHeaderBrowse.Name = "btnHeaderBrowse"
        Me.btnHeaderBrowse.TabIndex = 2
        Me.btnHeaderBrowse.Text = "Browse"
        '
        'chkHeader
        '
        Me.chkHeader.Checked = True
        Me.chkHeader.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkHeader.Location = New System.Drawing.Point(8, 16)
        Me.chkHeader.Name = "chkHeader"
        Me.chkHeader.Size = New System.Drawing.Size(112, 20)
        Me.chkHeader.TabIndex = 4
        Me.chkHeader.Text = "Header"
        '
        'lblHeaderTextLogo
        '
        Me.lblHeaderTextLogo.Location = New System.Drawing.Point(16, 48)
        Me.lblHeaderTextLogo.Name = "lblHeaderTextLogo"
        Me.lblHeaderTextLogo.Size = New System.Drawing.Size(104, 23)
        Me.lblHeaderTextLogo.TabIndex = 0
        Me.lblHeaderTextLogo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtHeader
        '
        Me.txtHeader.Location = New System.Drawing.Point(128, 48)
        Me.txtHeader.Name = "txtHeader"
        Me.txtHeader.Size = New System.Drawing.Size(344, 21)
        Me.txtHeader.TabIndex = 1
        '
        'btnPrintPreview1
        '
        Me.btnPrintPreview1.Location = New System.Drawing.Point(96, 320)
        Me.btnPrintPreview1.Name = "btnPrintPreview1"
        Me.btnPrintPreview1.Size = New System.Drawing.Size(104, 23)
        Me.btnPrintPreview1.TabIndex = 1
        Me.btnPrintPreview1.Text = "Print preview"
        '
        'btnPrint1
        '
        Me.btnPrint1.Location = New System.Drawing.Point(24, 320)
        Me.btnPrint1.Name = "btnPrint1"
        Me.btnPrint1.Size = New System.Drawing.Size(64, 23)
        Me.btnPrint1.TabIndex = 0
        Me.btnPrint1.Text = "Print"
        '
        'UltraTabControl1
        '
        Me.UltraTabControl1.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl1)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl2)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl3)
        Me.UltraTabControl1.Location = New System.Drawing.Point(8, 8)
        Me.UltraTabControl1.Name = "UltraTabControl1"
        Me.UltraTabControl1.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.UltraTabControl1.Size = New System.Drawing.Size(504, 304)
        Me.UltraTabControl1.TabIndex = 0
        Me.UltraTabControl1.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        UltraTab1.TabPage = Me.UltraTabPageControl1
        UltraTab1.Text = "Page"
        UltraTab2.TabPage = Me.UltraTabPageControl2
        UltraTab2.Text = "Margins"
        UltraTab3.TabPage = Me.UltraTabPageControl3
        UltraTab3.Text = "Header / Footer"
        Me.UltraTabControl1.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2, UltraTab3})
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(500, 278)
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(416, 320)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(328, 320)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        '
        'frmPageSetup
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(520, 350)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.UltraTabControl1)
        Me.Controls.Add(Me.btnPrint1)
        Me.Controls.Add(Me.btnPrintPreview1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPageSetup"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Page setup (Grid view only)"
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.cboPaperSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboPageSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.txtScaleing, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.UltraTabPageControl2.ResumeLayout(False)
        CType(Me.txtMarginFooter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMarginHeader, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMarginLeft, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMarginTop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMarginRight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMarginBottom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl3.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        CType(Me.cbFooterVert, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbFooterHoz, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFooter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.cbHeaderVert, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbHeaderHoz, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtHeader, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
