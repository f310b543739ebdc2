#Region "Imports"

Imports System.Data.SqlClient
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win

#End Region

Partial Public Class frmAgentBuilderWizard
	Inherits System.Windows.Forms.Form


	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim Appearance1 As Infragistics.Win.Appearance
		Dim Appearance2 As Infragistics.Win.Appearance
		Dim Appearance3 As Infragistics.Win.Appearance
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAgentBuilderWizard))
		Appearance1 = New Infragistics.Win.Appearance
		Appearance2 = New Infragistics.Win.Appearance
		Appearance3 = New Infragistics.Win.Appearance
		Dim SpinEditorButton1 As Infragistics.Win.UltraWinEditors.SpinEditorButton = New Infragistics.Win.UltraWinEditors.SpinEditorButton
		Dim SpinEditorButton2 As Infragistics.Win.UltraWinEditors.SpinEditorButton = New Infragistics.Win.UltraWinEditors.SpinEditorButton
		Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
		Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
		Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
		Dim UltraTab4 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
		Dim UltraTab5 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
		Dim UltraTab6 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
		Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
		Me.GroupBox10 = New System.Windows.Forms.GroupBox
		Me.btnSaveAgentProfile = New Infragistics.Win.Misc.UltraButton
		Me.Label21 = New System.Windows.Forms.Label
		Me.Label20 = New System.Windows.Forms.Label
		Me.Label19 = New System.Windows.Forms.Label
		Me.Label18 = New System.Windows.Forms.Label
		Me.Label17 = New System.Windows.Forms.Label
		Me.txtAgentFolder = New Infragistics.Win.UltraWinEditors.UltraTextEditor
		Me.btnAgentBrowse = New Infragistics.Win.Misc.UltraButton
		Me.UltraTabPageControl4 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
		Me.GroupBox9 = New System.Windows.Forms.GroupBox
		Me.cmbAuditDataLocation = New Infragistics.Win.UltraWinEditors.UltraComboEditor
		Me.Label16 = New System.Windows.Forms.Label
		Me.Label15 = New System.Windows.Forms.Label
		Me.Label14 = New System.Windows.Forms.Label
		Me.lblAuditDataLocation = New System.Windows.Forms.Label
		Me.Label12 = New System.Windows.Forms.Label
		Me.btnBrowse = New Infragistics.Win.Misc.UltraButton
		Me.txtAuditPassword = New Infragistics.Win.UltraWinEditors.UltraTextEditor
		Me.txtAuditUserName = New Infragistics.Win.UltraWinEditors.UltraTextEditor
		Me.txtAuditDataLocation = New Infragistics.Win.UltraWinEditors.UltraTextEditor
		Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
		Me.GroupBox4 = New System.Windows.Forms.GroupBox
		Me.btnPageDown = New Infragistics.Win.Misc.UltraButton
		Me.btnPageUp = New Infragistics.Win.Misc.UltraButton
		Me.btnFieldDown = New Infragistics.Win.Misc.UltraButton
		Me.btnFieldUp = New Infragistics.Win.Misc.UltraButton
		Me.btnRemoveAllFields = New Infragistics.Win.Misc.UltraButton
		Me.btnFieldProperties = New Infragistics.Win.Misc.UltraButton
		Me.btnRemoveField = New Infragistics.Win.Misc.UltraButton
		Me.btnAddAllFields = New Infragistics.Win.Misc.UltraButton
		Me.btnAddField = New Infragistics.Win.Misc.UltraButton
		Me.btnRenamePage = New Infragistics.Win.Misc.UltraButton
		Me.btnRemovePage = New Infragistics.Win.Misc.UltraButton
		Me.btnAddPage = New Infragistics.Win.Misc.UltraButton
		Me.grdSelectedFields = New Infragistics.Win.UltraWinGrid.UltraGrid
		Me.grdPages = New Infragistics.Win.UltraWinGrid.UltraGrid
		Me.grdAvailableFields = New Infragistics.Win.UltraWinGrid.UltraGrid
		Me.chkQuestionnaire = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
		Me.UltraTabPageControl3 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
		Me.GroupBox7 = New System.Windows.Forms.GroupBox
		Me.txtAuditText = New Infragistics.Win.UltraWinEditors.UltraTextEditor
		Me.lblAuditText = New System.Windows.Forms.Label
		Me.txtAuditTitle = New Infragistics.Win.UltraWinEditors.UltraTextEditor
		Me.lblAuditTitle = New System.Windows.Forms.Label
		Me.chkAuditMessage = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
		Me.UltraTabPageControl5 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
		Me.GroupBox3 = New System.Windows.Forms.GroupBox
		Me.Label9 = New System.Windows.Forms.Label
		Me.fraAuditTrigger = New System.Windows.Forms.GroupBox
		Me.lblEndDate = New System.Windows.Forms.Label
		Me.dtEndDate = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
		Me.lblStartDate = New System.Windows.Forms.Label
		Me.dtStartDate = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
		Me.chkUseAuditTrigger = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
		Me.fraFullAudit = New System.Windows.Forms.GroupBox
		Me.txtFullEveryDays = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
		Me.Label8 = New System.Windows.Forms.Label
		Me.rbtnFullEveryNDays = New System.Windows.Forms.RadioButton
		Me.rbtnFullWeekly = New System.Windows.Forms.RadioButton
		Me.rbtnFullDaily = New System.Windows.Forms.RadioButton
		Me.rbtnFullOnceOnly = New System.Windows.Forms.RadioButton
		Me.rbtnFullAlways = New System.Windows.Forms.RadioButton
		Me.fraStdAudit = New System.Windows.Forms.GroupBox
		Me.txtStdEveryDays = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
		Me.Label7 = New System.Windows.Forms.Label
		Me.rbtnStdEveryNDays = New System.Windows.Forms.RadioButton
		Me.rbtnStdWeekly = New System.Windows.Forms.RadioButton
		Me.rbtnStdDaily = New System.Windows.Forms.RadioButton
		Me.rbtnStdOnceOnly = New System.Windows.Forms.RadioButton
		Me.rbtnStdAlways = New System.Windows.Forms.RadioButton
		Me.UltraTabPageControl6 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
		Me.GroupBox2 = New System.Windows.Forms.GroupBox
		Me.btnStandardFullFileScan = New System.Windows.Forms.RadioButton
		Me.btnStandard = New System.Windows.Forms.RadioButton
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.btnLoadSavedProfile = New Infragistics.Win.Misc.UltraButton
		Me.lnkLinux = New System.Windows.Forms.LinkLabel
		Me.lnkMac = New System.Windows.Forms.LinkLabel
		Me.Label6 = New System.Windows.Forms.Label
		Me.btnAdvanced = New Infragistics.Win.Misc.UltraButton
		Me.UltraTabControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabControl
		Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
		Me.btnHelp = New Infragistics.Win.Misc.UltraButton
		Me.btnCancel = New Infragistics.Win.Misc.UltraButton
		Me.btnBack = New Infragistics.Win.Misc.UltraButton
		Me.btnNext = New Infragistics.Win.Misc.UltraButton
		Me.btnFinish = New Infragistics.Win.Misc.UltraButton
		Me.UltraToolbarsManager1 = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
		Me.UltraTabPageControl1.SuspendLayout()
		Me.GroupBox10.SuspendLayout()
		CType(Me.txtAgentFolder, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.UltraTabPageControl4.SuspendLayout()
		Me.GroupBox9.SuspendLayout()
		CType(Me.cmbAuditDataLocation, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.txtAuditPassword, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.txtAuditUserName, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.txtAuditDataLocation, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.UltraTabPageControl2.SuspendLayout()
		Me.GroupBox4.SuspendLayout()
		CType(Me.grdSelectedFields, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.grdPages, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.grdAvailableFields, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.UltraTabPageControl3.SuspendLayout()
		Me.GroupBox7.SuspendLayout()
		CType(Me.txtAuditText, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.txtAuditTitle, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.UltraTabPageControl5.SuspendLayout()
		Me.GroupBox3.SuspendLayout()
		Me.fraAuditTrigger.SuspendLayout()
		CType(Me.dtEndDate, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.dtStartDate, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.fraFullAudit.SuspendLayout()
		CType(Me.txtFullEveryDays, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.fraStdAudit.SuspendLayout()
		CType(Me.txtStdEveryDays, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.UltraTabPageControl6.SuspendLayout()
		Me.GroupBox2.SuspendLayout()
		Me.GroupBox1.SuspendLayout()
		CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.UltraTabControl1.SuspendLayout()
		CType(Me.UltraToolbarsManager1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'UltraTabPageControl1
		'
		Me.UltraTabPageControl1.Controls.Add(Me.GroupBox10)
		Me.UltraTabPageControl1.Location = New System.Drawing.Point(-10000, -10000)
		Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
		Me.UltraTabPageControl1.Size = New System.Drawing.Size(620, 262)
		'
		'GroupBox10
		'
		Me.GroupBox10.Controls.Add(Me.btnSaveAgentProfile)
		Me.GroupBox10.Controls.Add(Me.Label21)
		Me.GroupBox10.Controls.Add(Me.Label20)
		Me.GroupBox10.Controls.Add(Me.Label19)
		Me.GroupBox10.Controls.Add(Me.Label18)
		Me.GroupBox10.Controls.Add(Me.Label17)
		Me.GroupBox10.Controls.Add(Me.txtAgentFolder)
		Me.GroupBox10.Controls.Add(Me.btnAgentBrowse)
		Me.GroupBox10.Location = New System.Drawing.Point(10, 8)
		Me.GroupBox10.Name = "GroupBox10"
		Me.GroupBox10.Size = New System.Drawing.Size(600, 248)
		Me.GroupBox10.TabIndex = 2
		Me.GroupBox10.TabStop = False
		'
		'btnSaveAgentProfile
		'
		Me.btnSaveAgentProfile.Location = New System.Drawing.Point(424, 208)
		Me.btnSaveAgentProfile.Name = "btnSaveAgentProfile"
		Me.btnSaveAgentProfile.Size = New System.Drawing.Size(152, 23)
		Me.btnSaveAgentProfile.TabIndex = 7
		Me.btnSaveAgentProfile.Text = "Save agent profile"
		'
		'Label21
		'
		Me.Label21.Location = New System.Drawing.Point(16, 152)
		Me.Label21.Name = "Label21"
		Me.Label21.Size = New System.Drawing.Size(472, 23)
		Me.Label21.TabIndex = 6
		Me.Label21.Text = "Walk - around disk auditing - choose a floppy or a zip drive"
		'
		'Label20
		'
		Me.Label20.Location = New System.Drawing.Point(16, 128)
		Me.Label20.Name = "Label20"
		Me.Label20.Size = New System.Drawing.Size(472, 23)
		Me.Label20.TabIndex = 5
		Me.Label20.Text = "Email auditing - choose a temporary folder such as C:\temp"
		'
		'Label19
		'
		Me.Label19.Location = New System.Drawing.Point(16, 104)
		Me.Label19.Name = "Label19"
		Me.Label19.Size = New System.Drawing.Size(472, 23)
		Me.Label19.TabIndex = 4
		Me.Label19.Text = "LAN auditing - choose a network drive"
		'
		'Label18
		'
		Me.Label18.Location = New System.Drawing.Point(16, 80)
		Me.Label18.Name = "Label18"
		Me.Label18.Size = New System.Drawing.Size(472, 23)
		Me.Label18.TabIndex = 3
		Me.Label18.Text = "Hint:"
		'
		'Label17
		'
		Me.Label17.Location = New System.Drawing.Point(16, 16)
		Me.Label17.Name = "Label17"
		Me.Label17.Size = New System.Drawing.Size(480, 16)
		Me.Label17.TabIndex = 2
		Me.Label17.Text = "Choose the folder in which to store the configured audit agent"
		'
		'txtAgentFolder
		'
		Me.txtAgentFolder.Location = New System.Drawing.Point(16, 40)
		Me.txtAgentFolder.Name = "txtAgentFolder"
		Me.txtAgentFolder.Size = New System.Drawing.Size(480, 21)
		Me.txtAgentFolder.TabIndex = 1
		'
		'btnAgentBrowse
		'
		Me.btnAgentBrowse.Location = New System.Drawing.Point(512, 40)
		Me.btnAgentBrowse.Name = "btnAgentBrowse"
		Me.btnAgentBrowse.TabIndex = 0
		Me.btnAgentBrowse.Text = "Browse"
		'
		'UltraTabPageControl4
		'
		Me.UltraTabPageControl4.Controls.Add(Me.GroupBox9)
		Me.UltraTabPageControl4.Location = New System.Drawing.Point(-10000, -10000)
		Me.UltraTabPageControl4.Name = "UltraTabPageControl4"
		Me.UltraTabPageControl4.Size = New System.Drawing.Size(620, 262)
		'
		'GroupBox9
		'
		Me.GroupBox9.Controls.Add(Me.cmbAuditDataLocation)
		Me.GroupBox9.Controls.Add(Me.Label16)
		Me.GroupBox9.Controls.Add(Me.Label15)
		Me.GroupBox9.Controls.Add(Me.Label14)
		Me.GroupBox9.Controls.Add(Me.lblAuditDataLocation)
		Me.GroupBox9.Controls.Add(Me.Label12)
		Me.GroupBox9.Controls.Add(Me.btnBrowse)
		Me.GroupBox9.Controls.Add(Me.txtAuditPassword)
		Me.GroupBox9.Controls.Add(Me.txtAuditUserName)
		Me.GroupBox9.Controls.Add(Me.txtAuditDataLocation)
		Me.GroupBox9.Location = New System.Drawing.Point(10, 8)
		Me.GroupBox9.Name = "GroupBox9"
		Me.GroupBox9.Size = New System.Drawing.Size(600, 248)
		Me.GroupBox9.TabIndex = 1
		Me.GroupBox9.TabStop = False
		Me.GroupBox9.Text = "Where should the agent save the audit file (.inv)"
		'
		'cmbAuditDataLocation
		'
		Me.cmbAuditDataLocation.Location = New System.Drawing.Point(104, 40)
		Me.cmbAuditDataLocation.Name = "cmbAuditDataLocation"
		Me.cmbAuditDataLocation.TabIndex = 11
		'
		'Label16
		'
		Me.Label16.Location = New System.Drawing.Point(24, 160)
		Me.Label16.Name = "Label16"
		Me.Label16.Size = New System.Drawing.Size(480, 40)
		Me.Label16.TabIndex = 10
		Me.Label16.Text = "Choose if the agent saves to the folder it runs from (easiest) or another locatio" & _
		"n."
		Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label15
		'
		Me.Label15.Location = New System.Drawing.Point(248, 120)
		Me.Label15.Name = "Label15"
		Me.Label15.Size = New System.Drawing.Size(80, 23)
		Me.Label15.TabIndex = 9
		Me.Label15.Text = "Password"
		Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'Label14
		'
		Me.Label14.Location = New System.Drawing.Point(8, 120)
		Me.Label14.Name = "Label14"
		Me.Label14.Size = New System.Drawing.Size(88, 23)
		Me.Label14.TabIndex = 8
		Me.Label14.Text = "Login as"
		Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'lblAuditDataLocation
		'
		Me.lblAuditDataLocation.Location = New System.Drawing.Point(8, 80)
		Me.lblAuditDataLocation.Name = "lblAuditDataLocation"
		Me.lblAuditDataLocation.Size = New System.Drawing.Size(88, 23)
		Me.lblAuditDataLocation.TabIndex = 7
		Me.lblAuditDataLocation.Text = "Folder"
		Me.lblAuditDataLocation.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label12
		'
		Me.Label12.Location = New System.Drawing.Point(24, 40)
		Me.Label12.Name = "Label12"
		Me.Label12.Size = New System.Drawing.Size(72, 23)
		Me.Label12.TabIndex = 6
		Me.Label12.Text = "To:"
		Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'btnBrowse
		'
		Me.btnBrowse.Location = New System.Drawing.Point(512, 80)
		Me.btnBrowse.Name = "btnBrowse"
		Me.btnBrowse.Size = New System.Drawing.Size(80, 23)
		Me.btnBrowse.TabIndex = 5
		Me.btnBrowse.Text = "Browse"
		'
		'txtAuditPassword
		'
		Me.txtAuditPassword.Location = New System.Drawing.Point(344, 120)
		Me.txtAuditPassword.Name = "txtAuditPassword"
		Me.txtAuditPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
		Me.txtAuditPassword.Size = New System.Drawing.Size(96, 21)
		Me.txtAuditPassword.TabIndex = 3
		'
		'txtAuditUserName
		'
		Me.txtAuditUserName.Location = New System.Drawing.Point(104, 120)
		Me.txtAuditUserName.Name = "txtAuditUserName"
		Me.txtAuditUserName.Size = New System.Drawing.Size(128, 21)
		Me.txtAuditUserName.TabIndex = 2
		'
		'txtAuditDataLocation
		'
		Me.txtAuditDataLocation.Location = New System.Drawing.Point(104, 80)
		Me.txtAuditDataLocation.Name = "txtAuditDataLocation"
		Me.txtAuditDataLocation.Size = New System.Drawing.Size(392, 21)
		Me.txtAuditDataLocation.TabIndex = 1
		'
		'UltraTabPageControl2
		'
		Me.UltraTabPageControl2.Controls.Add(Me.GroupBox4)
		Me.UltraTabPageControl2.Location = New System.Drawing.Point(2, 24)
		Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
		Me.UltraTabPageControl2.Size = New System.Drawing.Size(620, 262)
		'
		'GroupBox4
		'
		Me.GroupBox4.Controls.Add(Me.btnPageDown)
		Me.GroupBox4.Controls.Add(Me.btnPageUp)
		Me.GroupBox4.Controls.Add(Me.btnFieldDown)
		Me.GroupBox4.Controls.Add(Me.btnFieldUp)
		Me.GroupBox4.Controls.Add(Me.btnRemoveAllFields)
		Me.GroupBox4.Controls.Add(Me.btnFieldProperties)
		Me.GroupBox4.Controls.Add(Me.btnRemoveField)
		Me.GroupBox4.Controls.Add(Me.btnAddAllFields)
		Me.GroupBox4.Controls.Add(Me.btnAddField)
		Me.GroupBox4.Controls.Add(Me.btnRenamePage)
		Me.GroupBox4.Controls.Add(Me.btnRemovePage)
		Me.GroupBox4.Controls.Add(Me.btnAddPage)
		Me.GroupBox4.Controls.Add(Me.grdSelectedFields)
		Me.GroupBox4.Controls.Add(Me.grdPages)
		Me.GroupBox4.Controls.Add(Me.grdAvailableFields)
		Me.GroupBox4.Controls.Add(Me.chkQuestionnaire)
		Me.GroupBox4.Location = New System.Drawing.Point(10, 8)
		Me.GroupBox4.Name = "GroupBox4"
		Me.GroupBox4.Size = New System.Drawing.Size(600, 248)
		Me.GroupBox4.TabIndex = 0
		Me.GroupBox4.TabStop = False
		'
		'btnPageDown
		'
		Me.btnPageDown.Anchor = System.Windows.Forms.AnchorStyles.None
		Appearance18.Image = CType(resources.GetObject("Appearance1.Image"), Object)
		Me.btnPageDown.Appearance = Appearance18
		Me.btnPageDown.Enabled = False
		Me.btnPageDown.Location = New System.Drawing.Point(568, 64)
		Me.btnPageDown.Name = "btnPageDown"
		Me.btnPageDown.Size = New System.Drawing.Size(24, 23)
		Me.btnPageDown.TabIndex = 7
		'
		'btnPageUp
		'
		Me.btnPageUp.Anchor = System.Windows.Forms.AnchorStyles.None
		Appearance1.Image = CType(resources.GetObject("Appearance2.Image"), Object)
		Me.btnPageUp.Appearance = Appearance1
		Me.btnPageUp.Enabled = False
		Me.btnPageUp.Location = New System.Drawing.Point(568, 32)
		Me.btnPageUp.Name = "btnPageUp"
		Me.btnPageUp.Size = New System.Drawing.Size(24, 23)
		Me.btnPageUp.TabIndex = 6
		'
		'btnFieldDown
		'
		Me.btnFieldDown.Anchor = System.Windows.Forms.AnchorStyles.None
		Appearance2.Image = CType(resources.GetObject("Appearance3.Image"), Object)
		Me.btnFieldDown.Appearance = Appearance2
		Me.btnFieldDown.Enabled = False
		Me.btnFieldDown.Location = New System.Drawing.Point(568, 168)
		Me.btnFieldDown.Name = "btnFieldDown"
		Me.btnFieldDown.Size = New System.Drawing.Size(24, 23)
		Me.btnFieldDown.TabIndex = 15
		'
		'btnFieldUp
		'
		Me.btnFieldUp.Anchor = System.Windows.Forms.AnchorStyles.None
		Appearance3.Image = CType(resources.GetObject("Appearance4.Image"), Object)
		Me.btnFieldUp.Appearance = Appearance3
		Me.btnFieldUp.Enabled = False
		Me.btnFieldUp.Location = New System.Drawing.Point(568, 136)
		Me.btnFieldUp.Name = "btnFieldUp"
		Me.btnFieldUp.Size = New System.Drawing.Size(24, 23)
		Me.btnFieldUp.TabIndex = 14
		'
		'btnRemoveAllFields
		'
		Me.btnRemoveAllFields.Enabled = False
		Me.btnRemoveAllFields.Location = New System.Drawing.Point(232, 176)
		Me.btnRemoveAllFields.Name = "btnRemoveAllFields"
		Me.btnRemoveAllFields.Size = New System.Drawing.Size(112, 23)
		Me.btnRemoveAllFields.TabIndex = 11
		Me.btnRemoveAllFields.Text = "<- Remove all"
		'
		'btnFieldProperties
		'
		Me.btnFieldProperties.Enabled = False
		Me.btnFieldProperties.Location = New System.Drawing.Point(232, 216)
		Me.btnFieldProperties.Name = "btnFieldProperties"
		Me.btnFieldProperties.Size = New System.Drawing.Size(112, 23)
		Me.btnFieldProperties.TabIndex = 12
		Me.btnFieldProperties.Text = "Field properties"
		'
		'btnRemoveField
		'
		Me.btnRemoveField.Enabled = False
		Me.btnRemoveField.Location = New System.Drawing.Point(232, 152)
		Me.btnRemoveField.Name = "btnRemoveField"
		Me.btnRemoveField.Size = New System.Drawing.Size(112, 23)
		Me.btnRemoveField.TabIndex = 10
		Me.btnRemoveField.Text = "<- Remove"
		'
		'btnAddAllFields
		'
		Me.btnAddAllFields.Enabled = False
		Me.btnAddAllFields.Location = New System.Drawing.Point(232, 128)
		Me.btnAddAllFields.Name = "btnAddAllFields"
		Me.btnAddAllFields.Size = New System.Drawing.Size(112, 23)
		Me.btnAddAllFields.TabIndex = 9
		Me.btnAddAllFields.Text = "Add all fields"
		'
		'btnAddField
		'
		Me.btnAddField.Enabled = False
		Me.btnAddField.Location = New System.Drawing.Point(232, 104)
		Me.btnAddField.Name = "btnAddField"
		Me.btnAddField.Size = New System.Drawing.Size(112, 23)
		Me.btnAddField.TabIndex = 8
		Me.btnAddField.Text = "Add ->"
		'
		'btnRenamePage
		'
		Me.btnRenamePage.Enabled = False
		Me.btnRenamePage.Location = New System.Drawing.Point(232, 64)
		Me.btnRenamePage.Name = "btnRenamePage"
		Me.btnRenamePage.Size = New System.Drawing.Size(112, 23)
		Me.btnRenamePage.TabIndex = 4
		Me.btnRenamePage.Text = "Rename page"
		'
		'btnRemovePage
		'
		Me.btnRemovePage.Enabled = False
		Me.btnRemovePage.Location = New System.Drawing.Point(232, 40)
		Me.btnRemovePage.Name = "btnRemovePage"
		Me.btnRemovePage.Size = New System.Drawing.Size(112, 23)
		Me.btnRemovePage.TabIndex = 3
		Me.btnRemovePage.Text = "Remove page"
		'
		'btnAddPage
		'
		Me.btnAddPage.Enabled = False
		Me.btnAddPage.Location = New System.Drawing.Point(232, 16)
		Me.btnAddPage.Name = "btnAddPage"
		Me.btnAddPage.Size = New System.Drawing.Size(112, 23)
		Me.btnAddPage.TabIndex = 2
		Me.btnAddPage.Text = "Add page"
		'
		'grdSelectedFields
		'
		Me.grdSelectedFields.Cursor = System.Windows.Forms.Cursors.Default
		Me.grdSelectedFields.Enabled = False
		Me.grdSelectedFields.Location = New System.Drawing.Point(352, 104)
		Me.grdSelectedFields.Name = "grdSelectedFields"
		Me.grdSelectedFields.Size = New System.Drawing.Size(216, 136)
		Me.grdSelectedFields.TabIndex = 13
		'
		'grdPages
		'
		Me.grdPages.Cursor = System.Windows.Forms.Cursors.Default
		Me.grdPages.Enabled = False
		Me.grdPages.Location = New System.Drawing.Point(352, 16)
		Me.grdPages.Name = "grdPages"
		Me.grdPages.Size = New System.Drawing.Size(216, 80)
		Me.grdPages.TabIndex = 5
		'
		'grdAvailableFields
		'
		Me.grdAvailableFields.Cursor = System.Windows.Forms.Cursors.Default
		Me.grdAvailableFields.Enabled = False
		Me.grdAvailableFields.Location = New System.Drawing.Point(8, 24)
		Me.grdAvailableFields.Name = "grdAvailableFields"
		Me.grdAvailableFields.Size = New System.Drawing.Size(216, 216)
		Me.grdAvailableFields.TabIndex = 1
		'
		'chkQuestionnaire
		'
		Me.chkQuestionnaire.Location = New System.Drawing.Point(24, 0)
		Me.chkQuestionnaire.Name = "chkQuestionnaire"
		Me.chkQuestionnaire.TabIndex = 0
		Me.chkQuestionnaire.Text = "Questionnaire ?"
		'
		'UltraTabPageControl3
		'
		Me.UltraTabPageControl3.Controls.Add(Me.GroupBox7)
		Me.UltraTabPageControl3.Location = New System.Drawing.Point(-10000, -10000)
		Me.UltraTabPageControl3.Name = "UltraTabPageControl3"
		Me.UltraTabPageControl3.Size = New System.Drawing.Size(620, 262)
		'
		'GroupBox7
		'
		Me.GroupBox7.Controls.Add(Me.txtAuditText)
		Me.GroupBox7.Controls.Add(Me.lblAuditText)
		Me.GroupBox7.Controls.Add(Me.txtAuditTitle)
		Me.GroupBox7.Controls.Add(Me.lblAuditTitle)
		Me.GroupBox7.Controls.Add(Me.chkAuditMessage)
		Me.GroupBox7.Location = New System.Drawing.Point(10, 8)
		Me.GroupBox7.Name = "GroupBox7"
		Me.GroupBox7.Size = New System.Drawing.Size(600, 248)
		Me.GroupBox7.TabIndex = 0
		Me.GroupBox7.TabStop = False
		'
		'txtAuditText
		'
		Me.txtAuditText.AcceptsReturn = True
		Me.txtAuditText.Location = New System.Drawing.Point(16, 112)
		Me.txtAuditText.MaxLength = 2000
		Me.txtAuditText.Multiline = True
		Me.txtAuditText.Name = "txtAuditText"
		Me.txtAuditText.Size = New System.Drawing.Size(568, 128)
		Me.txtAuditText.TabIndex = 4
		'
		'lblAuditText
		'
		Me.lblAuditText.Location = New System.Drawing.Point(24, 88)
		Me.lblAuditText.Name = "lblAuditText"
		Me.lblAuditText.Size = New System.Drawing.Size(464, 23)
		Me.lblAuditText.TabIndex = 3
		Me.lblAuditText.Text = "Message to be seen while the audit agent is running"
		'
		'txtAuditTitle
		'
		Me.txtAuditTitle.Location = New System.Drawing.Point(16, 56)
		Me.txtAuditTitle.Name = "txtAuditTitle"
		Me.txtAuditTitle.Size = New System.Drawing.Size(568, 21)
		Me.txtAuditTitle.TabIndex = 2
		'
		'lblAuditTitle
		'
		Me.lblAuditTitle.Location = New System.Drawing.Point(24, 32)
		Me.lblAuditTitle.Name = "lblAuditTitle"
		Me.lblAuditTitle.Size = New System.Drawing.Size(464, 23)
		Me.lblAuditTitle.TabIndex = 1
		Me.lblAuditTitle.Text = "The title of the audit window"
		'
		'chkAuditMessage
		'
		Me.chkAuditMessage.Location = New System.Drawing.Point(24, 0)
		Me.chkAuditMessage.Name = "chkAuditMessage"
		Me.chkAuditMessage.Size = New System.Drawing.Size(136, 20)
		Me.chkAuditMessage.TabIndex = 1
		Me.chkAuditMessage.Text = "Audit message ?"
		'
		'UltraTabPageControl5
		'
		Me.UltraTabPageControl5.Controls.Add(Me.GroupBox3)
		Me.UltraTabPageControl5.Location = New System.Drawing.Point(-10000, -10000)
		Me.UltraTabPageControl5.Name = "UltraTabPageControl5"
		Me.UltraTabPageControl5.Size = New System.Drawing.Size(620, 262)
		'
		'GroupBox3
		'
		Me.GroupBox3.Controls.Add(Me.Label9)
		Me.GroupBox3.Controls.Add(Me.fraAuditTrigger)
		Me.GroupBox3.Controls.Add(Me.chkUseAuditTrigger)
		Me.GroupBox3.Controls.Add(Me.fraFullAudit)
		Me.GroupBox3.Controls.Add(Me.fraStdAudit)
		Me.GroupBox3.Location = New System.Drawing.Point(10, 8)
		Me.GroupBox3.Name = "GroupBox3"
		Me.GroupBox3.Size = New System.Drawing.Size(600, 248)
		Me.GroupBox3.TabIndex = 1
		Me.GroupBox3.TabStop = False
		Me.GroupBox3.Text = "Select audit frequency"
		'
		'Label9
		'
		Me.Label9.Location = New System.Drawing.Point(16, 200)
		Me.Label9.Name = "Label9"
		Me.Label9.Size = New System.Drawing.Size(568, 32)
		Me.Label9.TabIndex = 4
		Me.Label9.Text = "Use this feature to determine how often and at what level the agent audits when e" & _
		"xecuted. Tip for new users: choose 'Always' and leave the audit trigger off."
		Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'fraAuditTrigger
		'
		Me.fraAuditTrigger.Controls.Add(Me.lblEndDate)
		Me.fraAuditTrigger.Controls.Add(Me.dtEndDate)
		Me.fraAuditTrigger.Controls.Add(Me.lblStartDate)
		Me.fraAuditTrigger.Controls.Add(Me.dtStartDate)
		Me.fraAuditTrigger.Enabled = False
		Me.fraAuditTrigger.Location = New System.Drawing.Point(416, 56)
		Me.fraAuditTrigger.Name = "fraAuditTrigger"
		Me.fraAuditTrigger.Size = New System.Drawing.Size(168, 128)
		Me.fraAuditTrigger.TabIndex = 3
		Me.fraAuditTrigger.TabStop = False
		Me.fraAuditTrigger.Text = "Audit trigger"
		'
		'lblEndDate
		'
		Me.lblEndDate.Enabled = False
		Me.lblEndDate.Location = New System.Drawing.Point(8, 72)
		Me.lblEndDate.Name = "lblEndDate"
		Me.lblEndDate.Size = New System.Drawing.Size(128, 23)
		Me.lblEndDate.TabIndex = 3
		Me.lblEndDate.Text = "Don't work after:"
		'
		'dtEndDate
		'
		Me.dtEndDate.Enabled = False
		Me.dtEndDate.Location = New System.Drawing.Point(16, 96)
		Me.dtEndDate.Name = "dtEndDate"
		Me.dtEndDate.Size = New System.Drawing.Size(136, 21)
		Me.dtEndDate.TabIndex = 2
		'
		'lblStartDate
		'
		Me.lblStartDate.Enabled = False
		Me.lblStartDate.Location = New System.Drawing.Point(8, 24)
		Me.lblStartDate.Name = "lblStartDate"
		Me.lblStartDate.Size = New System.Drawing.Size(128, 23)
		Me.lblStartDate.TabIndex = 1
		Me.lblStartDate.Text = "Don't work before:"
		'
		'dtStartDate
		'
		Me.dtStartDate.Enabled = False
		Me.dtStartDate.Location = New System.Drawing.Point(16, 48)
		Me.dtStartDate.Name = "dtStartDate"
		Me.dtStartDate.Size = New System.Drawing.Size(136, 21)
		Me.dtStartDate.TabIndex = 0
		'
		'chkUseAuditTrigger
		'
		Me.chkUseAuditTrigger.Location = New System.Drawing.Point(440, 8)
		Me.chkUseAuditTrigger.Name = "chkUseAuditTrigger"
		Me.chkUseAuditTrigger.Size = New System.Drawing.Size(144, 48)
		Me.chkUseAuditTrigger.TabIndex = 2
		Me.chkUseAuditTrigger.Text = "Use audit trigger (restricted agent life)"
		'
		'fraFullAudit
		'
		Me.fraFullAudit.Controls.Add(Me.txtFullEveryDays)
		Me.fraFullAudit.Controls.Add(Me.Label8)
		Me.fraFullAudit.Controls.Add(Me.rbtnFullEveryNDays)
		Me.fraFullAudit.Controls.Add(Me.rbtnFullWeekly)
		Me.fraFullAudit.Controls.Add(Me.rbtnFullDaily)
		Me.fraFullAudit.Controls.Add(Me.rbtnFullOnceOnly)
		Me.fraFullAudit.Controls.Add(Me.rbtnFullAlways)
		Me.fraFullAudit.Location = New System.Drawing.Point(216, 16)
		Me.fraFullAudit.Name = "fraFullAudit"
		Me.fraFullAudit.Size = New System.Drawing.Size(192, 168)
		Me.fraFullAudit.TabIndex = 1
		Me.fraFullAudit.TabStop = False
		Me.fraFullAudit.Text = "Include full file scan"
		'
		'txtFullEveryDays
		'
		Me.txtFullEveryDays.ButtonsRight.Add(SpinEditorButton1)
		Me.txtFullEveryDays.Enabled = False
		Me.txtFullEveryDays.Location = New System.Drawing.Point(64, 136)
		Me.txtFullEveryDays.MaskInput = "nn"
		Me.txtFullEveryDays.MaxValue = 99
		Me.txtFullEveryDays.MinValue = 1
		Me.txtFullEveryDays.Name = "txtFullEveryDays"
		Me.txtFullEveryDays.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
		Me.txtFullEveryDays.Size = New System.Drawing.Size(48, 21)
		Me.txtFullEveryDays.TabIndex = 12
		Me.txtFullEveryDays.Value = 1
		'
		'Label8
		'
		Me.Label8.Location = New System.Drawing.Point(120, 136)
		Me.Label8.Name = "Label8"
		Me.Label8.Size = New System.Drawing.Size(48, 23)
		Me.Label8.TabIndex = 11
		Me.Label8.Text = "Days"
		Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'rbtnFullEveryNDays
		'
		Me.rbtnFullEveryNDays.Location = New System.Drawing.Point(24, 112)
		Me.rbtnFullEveryNDays.Name = "rbtnFullEveryNDays"
		Me.rbtnFullEveryNDays.Size = New System.Drawing.Size(120, 24)
		Me.rbtnFullEveryNDays.TabIndex = 9
		Me.rbtnFullEveryNDays.Text = "Every"
		'
		'rbtnFullWeekly
		'
		Me.rbtnFullWeekly.Location = New System.Drawing.Point(24, 88)
		Me.rbtnFullWeekly.Name = "rbtnFullWeekly"
		Me.rbtnFullWeekly.Size = New System.Drawing.Size(120, 24)
		Me.rbtnFullWeekly.TabIndex = 8
		Me.rbtnFullWeekly.Text = "Weekly"
		'
		'rbtnFullDaily
		'
		Me.rbtnFullDaily.Location = New System.Drawing.Point(24, 64)
		Me.rbtnFullDaily.Name = "rbtnFullDaily"
		Me.rbtnFullDaily.Size = New System.Drawing.Size(120, 24)
		Me.rbtnFullDaily.TabIndex = 7
		Me.rbtnFullDaily.Text = "Daily"
		'
		'rbtnFullOnceOnly
		'
		Me.rbtnFullOnceOnly.Location = New System.Drawing.Point(24, 40)
		Me.rbtnFullOnceOnly.Name = "rbtnFullOnceOnly"
		Me.rbtnFullOnceOnly.Size = New System.Drawing.Size(120, 24)
		Me.rbtnFullOnceOnly.TabIndex = 6
		Me.rbtnFullOnceOnly.Text = "Once only"
		'
		'rbtnFullAlways
		'
		Me.rbtnFullAlways.Location = New System.Drawing.Point(24, 16)
		Me.rbtnFullAlways.Name = "rbtnFullAlways"
		Me.rbtnFullAlways.Size = New System.Drawing.Size(120, 24)
		Me.rbtnFullAlways.TabIndex = 5
		Me.rbtnFullAlways.Text = "Always"
		'
		'fraStdAudit
		'
		Me.fraStdAudit.Controls.Add(Me.txtStdEveryDays)
		Me.fraStdAudit.Controls.Add(Me.Label7)
		Me.fraStdAudit.Controls.Add(Me.rbtnStdEveryNDays)
		Me.fraStdAudit.Controls.Add(Me.rbtnStdWeekly)
		Me.fraStdAudit.Controls.Add(Me.rbtnStdDaily)
		Me.fraStdAudit.Controls.Add(Me.rbtnStdOnceOnly)
		Me.fraStdAudit.Controls.Add(Me.rbtnStdAlways)
		Me.fraStdAudit.Location = New System.Drawing.Point(16, 16)
		Me.fraStdAudit.Name = "fraStdAudit"
		Me.fraStdAudit.Size = New System.Drawing.Size(192, 168)
		Me.fraStdAudit.TabIndex = 0
		Me.fraStdAudit.TabStop = False
		Me.fraStdAudit.Text = "Run standard audit"
		'
		'txtStdEveryDays
		'
		Me.txtStdEveryDays.ButtonsRight.Add(SpinEditorButton2)
		Me.txtStdEveryDays.Enabled = False
		Me.txtStdEveryDays.Location = New System.Drawing.Point(64, 136)
		Me.txtStdEveryDays.MaskInput = "nn"
		Me.txtStdEveryDays.MaxValue = 99
		Me.txtStdEveryDays.MinValue = 1
		Me.txtStdEveryDays.Name = "txtStdEveryDays"
		Me.txtStdEveryDays.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
		Me.txtStdEveryDays.Size = New System.Drawing.Size(48, 21)
		Me.txtStdEveryDays.TabIndex = 7
		Me.txtStdEveryDays.Value = 1
		'
		'Label7
		'
		Me.Label7.Location = New System.Drawing.Point(120, 136)
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(48, 23)
		Me.Label7.TabIndex = 6
		Me.Label7.Text = "Days"
		Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'rbtnStdEveryNDays
		'
		Me.rbtnStdEveryNDays.Location = New System.Drawing.Point(24, 112)
		Me.rbtnStdEveryNDays.Name = "rbtnStdEveryNDays"
		Me.rbtnStdEveryNDays.Size = New System.Drawing.Size(112, 24)
		Me.rbtnStdEveryNDays.TabIndex = 4
		Me.rbtnStdEveryNDays.Text = "Every"
		'
		'rbtnStdWeekly
		'
		Me.rbtnStdWeekly.Location = New System.Drawing.Point(24, 88)
		Me.rbtnStdWeekly.Name = "rbtnStdWeekly"
		Me.rbtnStdWeekly.Size = New System.Drawing.Size(112, 24)
		Me.rbtnStdWeekly.TabIndex = 3
		Me.rbtnStdWeekly.Text = "Weekly"
		'
		'rbtnStdDaily
		'
		Me.rbtnStdDaily.Location = New System.Drawing.Point(24, 64)
		Me.rbtnStdDaily.Name = "rbtnStdDaily"
		Me.rbtnStdDaily.Size = New System.Drawing.Size(112, 24)
		Me.rbtnStdDaily.TabIndex = 2
		Me.rbtnStdDaily.Text = "Daily"
		'
		'rbtnStdOnceOnly
		'
		Me.rbtnStdOnceOnly.Location = New System.Drawing.Point(24, 40)
		Me.rbtnStdOnceOnly.Name = "rbtnStdOnceOnly"
		Me.rbtnStdOnceOnly.Size = New System.Drawing.Size(112, 24)
		Me.rbtnStdOnceOnly.TabIndex = 1
		Me.rbtnStdOnceOnly.Text = "Once only"
		'
		'rbtnStdAlways
		'
		Me.rbtnStdAlways.Location = New System.Drawing.Point(24, 16)
		Me.rbtnStdAlways.Name = "rbtnStdAlways"
		Me.rbtnStdAlways.Size = New System.Drawing.Size(112, 24)
		Me.rbtnStdAlways.TabIndex = 0
		Me.rbtnStdAlways.Text = "Always"
		'
		'UltraTabPageControl6
		'
		Me.UltraTabPageControl6.Controls.Add(Me.GroupBox2)
		Me.UltraTabPageControl6.Controls.Add(Me.GroupBox1)
		Me.UltraTabPageControl6.Location = New System.Drawing.Point(-10000, -10000)
		Me.UltraTabPageControl6.Name = "UltraTabPageControl6"
		Me.UltraTabPageControl6.Size = New System.Drawing.Size(620, 262)
		'
		'GroupBox2
		'
		Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
		Me.GroupBox2.Controls.Add(Me.btnStandardFullFileScan)
		Me.GroupBox2.Controls.Add(Me.btnStandard)
		Me.GroupBox2.Controls.Add(Me.Label5)
		Me.GroupBox2.Controls.Add(Me.Label2)
		Me.GroupBox2.Controls.Add(Me.Label4)
		Me.GroupBox2.Controls.Add(Me.Label3)
		Me.GroupBox2.Controls.Add(Me.Label1)
		Me.GroupBox2.Location = New System.Drawing.Point(10, 120)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.Size = New System.Drawing.Size(600, 136)
		Me.GroupBox2.TabIndex = 3
		Me.GroupBox2.TabStop = False
		Me.GroupBox2.Text = "Select audit level"
		'
		'btnStandardFullFileScan
		'
		Me.btnStandardFullFileScan.Location = New System.Drawing.Point(296, 24)
		Me.btnStandardFullFileScan.Name = "btnStandardFullFileScan"
		Me.btnStandardFullFileScan.Size = New System.Drawing.Size(240, 32)
		Me.btnStandardFullFileScan.TabIndex = 9
		Me.btnStandardFullFileScan.Text = "Standard + full file scan"
		'
		'btnStandard
		'
		Me.btnStandard.Location = New System.Drawing.Point(80, 24)
		Me.btnStandard.Name = "btnStandard"
		Me.btnStandard.Size = New System.Drawing.Size(192, 32)
		Me.btnStandard.TabIndex = 8
		Me.btnStandard.Text = "Standard"
		'
		'Label5
		'
		Me.Label5.Location = New System.Drawing.Point(296, 96)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(240, 24)
		Me.Label5.TabIndex = 7
		Me.Label5.Text = "+ detailed file match software audit"
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(296, 80)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(240, 16)
		Me.Label2.TabIndex = 6
		Me.Label2.Text = "+ registry software audit"
		'
		'Label4
		'
		Me.Label4.Location = New System.Drawing.Point(296, 64)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(240, 16)
		Me.Label4.TabIndex = 5
		Me.Label4.Text = "hardware audit"
		'
		'Label3
		'
		Me.Label3.Location = New System.Drawing.Point(80, 80)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(200, 16)
		Me.Label3.TabIndex = 4
		Me.Label3.Text = "+ registry software audit"
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(80, 64)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(200, 16)
		Me.Label1.TabIndex = 2
		Me.Label1.Text = "hardware audit"
		'
		'GroupBox1
		'
		Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
		Me.GroupBox1.Controls.Add(Me.btnLoadSavedProfile)
		Me.GroupBox1.Controls.Add(Me.lnkLinux)
		Me.GroupBox1.Controls.Add(Me.lnkMac)
		Me.GroupBox1.Controls.Add(Me.Label6)
		Me.GroupBox1.Controls.Add(Me.btnAdvanced)
		Me.GroupBox1.Location = New System.Drawing.Point(10, 8)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(600, 104)
		Me.GroupBox1.TabIndex = 2
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "Select audit type"
		'
		'btnLoadSavedProfile
		'
		Me.btnLoadSavedProfile.Location = New System.Drawing.Point(400, 56)
		Me.btnLoadSavedProfile.Name = "btnLoadSavedProfile"
		Me.btnLoadSavedProfile.Size = New System.Drawing.Size(168, 23)
		Me.btnLoadSavedProfile.TabIndex = 4
		Me.btnLoadSavedProfile.Text = "Load saved profile"
		'
		'lnkLinux
		'
		Me.lnkLinux.LinkArea = New System.Windows.Forms.LinkArea(0, 11)
		Me.lnkLinux.Location = New System.Drawing.Point(72, 72)
		Me.lnkLinux.Name = "lnkLinux"
		Me.lnkLinux.Size = New System.Drawing.Size(200, 23)
		Me.lnkLinux.TabIndex = 3
		Me.lnkLinux.TabStop = True
		Me.lnkLinux.Text = "Linux agent"
		'
		'lnkMac
		'
		Me.lnkMac.LinkArea = New System.Windows.Forms.LinkArea(0, 9)
		Me.lnkMac.Location = New System.Drawing.Point(72, 48)
		Me.lnkMac.Name = "lnkMac"
		Me.lnkMac.Size = New System.Drawing.Size(200, 23)
		Me.lnkMac.TabIndex = 2
		Me.lnkMac.TabStop = True
		Me.lnkMac.Text = "Mac agent"
		'
		'Label6
		'
		Me.Label6.Location = New System.Drawing.Point(72, 24)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(224, 16)
		Me.Label6.TabIndex = 1
		Me.Label6.Text = "Win 9x, ME, NT, 2000, XP"
		'
		'btnAdvanced
		'
		Me.btnAdvanced.Location = New System.Drawing.Point(400, 24)
		Me.btnAdvanced.Name = "btnAdvanced"
		Me.btnAdvanced.Size = New System.Drawing.Size(168, 23)
		Me.btnAdvanced.TabIndex = 0
		Me.btnAdvanced.Text = "Advanced"
		'
		'UltraTabControl1
		'
		Me.UltraTabControl1.BackColor = System.Drawing.SystemColors.Control
		Me.UltraTabControl1.Controls.Add(Me.UltraTabSharedControlsPage1)
		Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl1)
		Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl2)
		Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl3)
		Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl4)
		Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl5)
		Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl6)
		Me.UltraTabControl1.Location = New System.Drawing.Point(9, 8)
		Me.UltraTabControl1.Name = "UltraTabControl1"
		Me.UltraTabControl1.SharedControlsPage = Me.UltraTabSharedControlsPage1
		Me.UltraTabControl1.ShowTabListButton = Infragistics.Win.DefaultableBoolean.[False]
		Me.UltraTabControl1.Size = New System.Drawing.Size(624, 288)
		Me.UltraTabControl1.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
		Me.UltraTabControl1.TabIndex = 0
		Me.UltraTabControl1.TabOrientation = Infragistics.Win.UltraWinTabs.TabOrientation.TopRight
		UltraTab1.TabPage = Me.UltraTabPageControl1
		UltraTab1.Text = "6"
		UltraTab1.ToolTipText = "Audit path"
		UltraTab2.TabPage = Me.UltraTabPageControl4
		UltraTab2.Text = "5"
		UltraTab2.ToolTipText = "Audit location"
		UltraTab3.TabPage = Me.UltraTabPageControl2
		UltraTab3.Text = "4"
		UltraTab3.ToolTipText = "Audit questionnaire"
		UltraTab4.TabPage = Me.UltraTabPageControl3
		UltraTab4.Text = "3"
		UltraTab4.ToolTipText = "Audit message"
		UltraTab5.TabPage = Me.UltraTabPageControl5
		UltraTab5.Text = "2"
		UltraTab5.ToolTipText = "Audit frequency"
		UltraTab6.TabPage = Me.UltraTabPageControl6
		UltraTab6.Text = "1"
		UltraTab6.ToolTipText = "Audit type"
		Me.UltraTabControl1.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2, UltraTab3, UltraTab4, UltraTab5, UltraTab6})
		'
		'UltraTabSharedControlsPage1
		'
		Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
		Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
		Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(620, 262)
		'
		'btnHelp
		'
		Me.btnHelp.Location = New System.Drawing.Point(16, 304)
		Me.btnHelp.Name = "btnHelp"
		Me.btnHelp.Size = New System.Drawing.Size(80, 23)
		Me.btnHelp.TabIndex = 1
		Me.btnHelp.Text = "Help"
		'
		'btnCancel
		'
		Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCancel.Location = New System.Drawing.Point(288, 304)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(80, 23)
		Me.btnCancel.TabIndex = 2
		Me.btnCancel.Text = "Cancel"
		'
		'btnBack
		'
		Me.btnBack.Enabled = False
		Me.btnBack.Location = New System.Drawing.Point(376, 304)
		Me.btnBack.Name = "btnBack"
		Me.btnBack.Size = New System.Drawing.Size(80, 23)
		Me.btnBack.TabIndex = 3
		Me.btnBack.Text = "< Back"
		'
		'btnNext
		'
		Me.btnNext.Location = New System.Drawing.Point(464, 304)
		Me.btnNext.Name = "btnNext"
		Me.btnNext.Size = New System.Drawing.Size(80, 23)
		Me.btnNext.TabIndex = 4
		Me.btnNext.Text = "Next >"
		'
		'btnFinish
		'
		Me.btnFinish.Location = New System.Drawing.Point(552, 304)
		Me.btnFinish.Name = "btnFinish"
		Me.btnFinish.Size = New System.Drawing.Size(80, 23)
		Me.btnFinish.TabIndex = 5
		Me.btnFinish.Text = "Finish"
		'
		'UltraToolbarsManager1
		'
		Me.UltraToolbarsManager1.DesignerFlags = 1
		Me.UltraToolbarsManager1.DockWithinContainer = Me
		'
		'_frmAgentBuilderWizard_Toolbars_Dock_Area_Left
		'
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Left.Location = New System.Drawing.Point(0, 0)
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Left.Name = "_frmAgentBuilderWizard_Toolbars_Dock_Area_Left"
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Left.Size = New System.Drawing.Size(0, 336)
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Left.ToolbarsManager = Me.UltraToolbarsManager1
		'
		'_frmAgentBuilderWizard_Toolbars_Dock_Area_Right
		'
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Right.Location = New System.Drawing.Point(642, 0)
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Right.Name = "_frmAgentBuilderWizard_Toolbars_Dock_Area_Right"
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Right.Size = New System.Drawing.Size(0, 336)
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Right.ToolbarsManager = Me.UltraToolbarsManager1
		'
		'_frmAgentBuilderWizard_Toolbars_Dock_Area_Top
		'
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(0, 0)
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Top.Name = "_frmAgentBuilderWizard_Toolbars_Dock_Area_Top"
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(642, 0)
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Top.ToolbarsManager = Me.UltraToolbarsManager1
		'
		'_frmAgentBuilderWizard_Toolbars_Dock_Area_Bottom
		'
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Bottom.Location = New System.Drawing.Point(0, 336)
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Bottom.Name = "_frmAgentBuilderWizard_Toolbars_Dock_Area_Bottom"
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Bottom.Size = New System.Drawing.Size(642, 0)
		Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.UltraToolbarsManager1
		'
		'frmAgentBuilderWizard
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me.btnCancel
		Me.ClientSize = New System.Drawing.Size(642, 336)
		Me.Controls.Add(Me.btnFinish)
		Me.Controls.Add(Me.btnNext)
		Me.Controls.Add(Me.btnBack)
		Me.Controls.Add(Me.btnCancel)
		Me.Controls.Add(Me.btnHelp)
		Me.Controls.Add(Me.UltraTabControl1)
		Me.Controls.Add(Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Left)
		Me.Controls.Add(Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Right)
		Me.Controls.Add(Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Top)
		Me.Controls.Add(Me._frmAgentBuilderWizard_Toolbars_Dock_Area_Bottom)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.KeyPreview = True
		Me.Name = "frmAgentBuilderWizard"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Agent builder wizard"
		Me.UltraTabPageControl1.ResumeLayout(False)
		Me.GroupBox10.ResumeLayout(False)
		CType(Me.txtAgentFolder, System.ComponentModel.ISupportInitialize).EndInit()
		Me.UltraTabPageControl4.ResumeLayout(False)
		Me.GroupBox9.ResumeLayout(False)
		CType(Me.cmbAuditDataLocation, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.txtAuditPassword, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.txtAuditUserName, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.txtAuditDataLocation, System.ComponentModel.ISupportInitialize).EndInit()
		Me.UltraTabPageControl2.ResumeLayout(False)
		Me.GroupBox4.ResumeLayout(False)
		CType(Me.grdSelectedFields, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.grdPages, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.grdAvailableFields, System.ComponentModel.ISupportInitialize).EndInit()
		Me.UltraTabPageControl3.ResumeLayout(False)
		Me.GroupBox7.ResumeLayout(False)
		CType(Me.txtAuditText, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.txtAuditTitle, System.ComponentModel.ISupportInitialize).EndInit()
		Me.UltraTabPageControl5.ResumeLayout(False)
		Me.GroupBox3.ResumeLayout(False)
		Me.fraAuditTrigger.ResumeLayout(False)
		CType(Me.dtEndDate, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.dtStartDate, System.ComponentModel.ISupportInitialize).EndInit()
		Me.fraFullAudit.ResumeLayout(False)
		CType(Me.txtFullEveryDays, System.ComponentModel.ISupportInitialize).EndInit()
		Me.fraStdAudit.ResumeLayout(False)
		CType(Me.txtStdEveryDays, System.ComponentModel.ISupportInitialize).EndInit()
		Me.UltraTabPageControl6.ResumeLayout(False)
		Me.GroupBox2.ResumeLayout(False)
		Me.GroupBox1.ResumeLayout(False)
		CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.UltraTabControl1.ResumeLayout(False)
		CType(Me.UltraToolbarsManager1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub


End Class
