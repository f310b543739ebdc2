Partial Class frmAdvanced
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab4 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab5 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab6 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab7 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab8 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab10 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.TrackGrid = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.btnTrackedRemove = New Infragistics.Win.Misc.UltraButton
        Me.btnTrackedAdd = New Infragistics.Win.Misc.UltraButton
        Me.txtTrackFiles = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblTrackSelected = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblTrackFiles = New System.Windows.Forms.Label
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.grpLocation = New System.Windows.Forms.GroupBox
        Me.txtLocation = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.rbtnLocation = New System.Windows.Forms.RadioButton
        Me.rbtnPath = New System.Windows.Forms.RadioButton
        Me.rbtnRoot = New System.Windows.Forms.RadioButton
        Me.CaptureGrid = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.btnCaptureRemove = New Infragistics.Win.Misc.UltraButton
        Me.btnCaptureAdd = New Infragistics.Win.Misc.UltraButton
        Me.txtCaptureFiles = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.lblCaptureSelected = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblCaptureFiles = New System.Windows.Forms.Label
        Me.UltraTabPageControl3 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.btnAddExt = New Infragistics.Win.Misc.UltraButton
        Me.btnAddAllExt = New Infragistics.Win.Misc.UltraButton
        Me.btnRemoveExt = New Infragistics.Win.Misc.UltraButton
        Me.btnRemoveAllExt = New Infragistics.Win.Misc.UltraButton
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.btnRemoveFileExt = New Infragistics.Win.Misc.UltraButton
        Me.btnAddNewExt = New Infragistics.Win.Misc.UltraButton
        Me.txtNewExt = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Label8 = New System.Windows.Forms.Label
        Me.lstFileExtSelected = New System.Windows.Forms.ListBox
        Me.lstFileExtAvail = New System.Windows.Forms.ListBox
        Me.UltraTabPageControl4 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.btnRemoveAllExcluded = New Infragistics.Win.Misc.UltraButton
        Me.btnRemoveExcluded = New Infragistics.Win.Misc.UltraButton
        Me.btnAddExcluded = New Infragistics.Win.Misc.UltraButton
        Me.Label12 = New System.Windows.Forms.Label
        Me.lstExcludedFiles = New System.Windows.Forms.ListBox
        Me.txtExcludedPathName = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.UltraTabPageControl8 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.chkUseNonWMI = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkUseWMI = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.chkDescription = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkEXEType = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkCreateTime = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkLastWriteTime = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkCodePage = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkLanguageID = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkProductVersion = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkOriginalFileName = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkInternalName = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkFileVersion = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkMagicNumber = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkFileSize = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkLastAccessTime = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkProductName = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkCompanyName = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkFilePath = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.UltraTabPageControl6 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.GroupBox9 = New System.Windows.Forms.GroupBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.btnBrowseIniFilePath = New Infragistics.Win.Misc.UltraButton
        Me.txtIniFilePath = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.chkSpecifyIniPath = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.UltraTabPageControl5 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.GroupBox12 = New System.Windows.Forms.GroupBox
        Me.chkActivateAssetIDReset = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.Label19 = New System.Windows.Forms.Label
        Me.GroupBox11 = New System.Windows.Forms.GroupBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.btnResetAgentConfig = New System.Windows.Forms.Button
        Me.GroupBox10 = New System.Windows.Forms.GroupBox
        Me.rbtnUseComputerName = New System.Windows.Forms.RadioButton
        Me.rbtnUseUniqueNum = New System.Windows.Forms.RadioButton
        Me.rbtnUseNodeAddr = New System.Windows.Forms.RadioButton
        Me.Label17 = New System.Windows.Forms.Label
        Me.UltraTabPageControl7 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtTimeout = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtRetryAttempts = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnLoggingBrowse = New Infragistics.Win.Misc.UltraButton
        Me.txtLogFilePath = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.chkGenerateLog = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.UltraTabPageControl9 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.grpRemoteAuditRegistryKeys = New System.Windows.Forms.GroupBox
        Me.btnDeleteRemoteRegKey = New Infragistics.Win.Misc.UltraButton
        Me.btnAddRemoteRegKey = New Infragistics.Win.Misc.UltraButton
        Me.ugdRemoteAuditRegistryKeys = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.chkCollectRemoteAuditRegistryKeysData = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.UltraTabControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.btnHelp = New Infragistics.Win.Misc.UltraButton
        Me.btnOK = New Infragistics.Win.Misc.UltraButton
        Me.btnCancel = New Infragistics.Win.Misc.UltraButton
        Me.UltraTabPageControl1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.TrackGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTrackFiles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.grpLocation.SuspendLayout()
        CType(Me.txtLocation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CaptureGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCaptureFiles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.txtNewExt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl4.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.txtExcludedPathName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl8.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.UltraTabPageControl6.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        CType(Me.txtIniFilePath, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl5.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.UltraTabPageControl7.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.txtTimeout, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtRetryAttempts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.txtLogFilePath, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl9.SuspendLayout()
        Me.grpRemoteAuditRegistryKeys.SuspendLayout()
        CType(Me.ugdRemoteAuditRegistryKeys, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.GroupBox1)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(628, 234)
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.TrackGrid)
        Me.GroupBox1.Controls.Add(Me.btnTrackedRemove)
        Me.GroupBox1.Controls.Add(Me.btnTrackedAdd)
        Me.GroupBox1.Controls.Add(Me.txtTrackFiles)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.lblTrackSelected)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.lblTrackFiles)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(600, 216)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "File tracking"
        '
        'TrackGrid
        '
        Me.TrackGrid.Enabled = False
        Me.TrackGrid.Location = New System.Drawing.Point(272, 72)
        Me.TrackGrid.Name = "TrackGrid"
        Me.TrackGrid.Size = New System.Drawing.Size(304, 136)
        Me.TrackGrid.TabIndex = 9
        '
        'btnTrackedRemove
        '
        Me.btnTrackedRemove.Enabled = False
        Me.btnTrackedRemove.Location = New System.Drawing.Point(192, 88)
        Me.btnTrackedRemove.Name = "btnTrackedRemove"
        Me.btnTrackedRemove.Size = New System.Drawing.Size(75, 23)
        Me.btnTrackedRemove.TabIndex = 7
        Me.btnTrackedRemove.Text = "<- Remove"
        '
        'btnTrackedAdd
        '
        Me.btnTrackedAdd.Enabled = False
        Me.btnTrackedAdd.Location = New System.Drawing.Point(192, 64)
        Me.btnTrackedAdd.Name = "btnTrackedAdd"
        Me.btnTrackedAdd.Size = New System.Drawing.Size(75, 23)
        Me.btnTrackedAdd.TabIndex = 6
        Me.btnTrackedAdd.Text = "Add ->"
        '
        'txtTrackFiles
        '
        Me.txtTrackFiles.Enabled = False
        Me.txtTrackFiles.Location = New System.Drawing.Point(32, 40)
        Me.txtTrackFiles.Name = "txtTrackFiles"
        Me.txtTrackFiles.Size = New System.Drawing.Size(240, 21)
        Me.txtTrackFiles.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(40, 152)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(216, 48)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "See the Help file for more information on the File tracking feature"
        '
        'lblTrackSelected
        '
        Me.lblTrackSelected.Enabled = False
        Me.lblTrackSelected.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTrackSelected.Location = New System.Drawing.Point(312, 48)
        Me.lblTrackSelected.Name = "lblTrackSelected"
        Me.lblTrackSelected.Size = New System.Drawing.Size(176, 24)
        Me.lblTrackSelected.TabIndex = 2
        Me.lblTrackSelected.Text = "Select files (maximum 8)"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(304, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(192, 32)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "This option is only available when 'Full File Scan' is selected."
        '
        'lblTrackFiles
        '
        Me.lblTrackFiles.Enabled = False
        Me.lblTrackFiles.Location = New System.Drawing.Point(32, 16)
        Me.lblTrackFiles.Name = "lblTrackFiles"
        Me.lblTrackFiles.Size = New System.Drawing.Size(248, 24)
        Me.lblTrackFiles.TabIndex = 0
        Me.lblTrackFiles.Text = "Type in the name of the test file to track"
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.GroupBox2)
        Me.UltraTabPageControl2.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        Me.UltraTabPageControl2.Size = New System.Drawing.Size(628, 234)
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.grpLocation)
        Me.GroupBox2.Controls.Add(Me.CaptureGrid)
        Me.GroupBox2.Controls.Add(Me.btnCaptureRemove)
        Me.GroupBox2.Controls.Add(Me.btnCaptureAdd)
        Me.GroupBox2.Controls.Add(Me.txtCaptureFiles)
        Me.GroupBox2.Controls.Add(Me.lblCaptureSelected)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.lblCaptureFiles)
        Me.GroupBox2.Location = New System.Drawing.Point(16, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(600, 216)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "File capture"
        '
        'grpLocation
        '
        Me.grpLocation.Controls.Add(Me.txtLocation)
        Me.grpLocation.Controls.Add(Me.rbtnLocation)
        Me.grpLocation.Controls.Add(Me.rbtnPath)
        Me.grpLocation.Controls.Add(Me.rbtnRoot)
        Me.grpLocation.Enabled = False
        Me.grpLocation.Location = New System.Drawing.Point(16, 112)
        Me.grpLocation.Name = "grpLocation"
        Me.grpLocation.Size = New System.Drawing.Size(248, 96)
        Me.grpLocation.TabIndex = 10
        Me.grpLocation.TabStop = False
        Me.grpLocation.Text = "Location of file"
        '
        'txtLocation
        '
        Me.txtLocation.Enabled = False
        Me.txtLocation.Location = New System.Drawing.Point(32, 64)
        Me.txtLocation.Name = "txtLocation"
        Me.txtLocation.Size = New System.Drawing.Size(208, 21)
        Me.txtLocation.TabIndex = 3
        '
        'rbtnLocation
        '
        Me.rbtnLocation.Enabled = False
        Me.rbtnLocation.Location = New System.Drawing.Point(16, 48)
        Me.rbtnLocation.Name = "rbtnLocation"
        Me.rbtnLocation.Size = New System.Drawing.Size(208, 16)
        Me.rbtnLocation.TabIndex = 2
        Me.rbtnLocation.Text = "Specified location"
        '
        'rbtnPath
        '
        Me.rbtnPath.Enabled = False
        Me.rbtnPath.Location = New System.Drawing.Point(16, 32)
        Me.rbtnPath.Name = "rbtnPath"
        Me.rbtnPath.Size = New System.Drawing.Size(208, 16)
        Me.rbtnPath.TabIndex = 1
        Me.rbtnPath.Text = "Path"
        '
        'rbtnRoot
        '
        Me.rbtnRoot.Enabled = False
        Me.rbtnRoot.Location = New System.Drawing.Point(16, 16)
        Me.rbtnRoot.Name = "rbtnRoot"
        Me.rbtnRoot.Size = New System.Drawing.Size(208, 16)
        Me.rbtnRoot.TabIndex = 0
        Me.rbtnRoot.Text = "Root of boot drive"
        '
        'CaptureGrid
        '
        Me.CaptureGrid.Enabled = False
        Me.CaptureGrid.Location = New System.Drawing.Point(272, 72)
        Me.CaptureGrid.Name = "CaptureGrid"
        Me.CaptureGrid.Size = New System.Drawing.Size(304, 136)
        Me.CaptureGrid.TabIndex = 9
        '
        'btnCaptureRemove
        '
        Me.btnCaptureRemove.Enabled = False
        Me.btnCaptureRemove.Location = New System.Drawing.Point(192, 88)
        Me.btnCaptureRemove.Name = "btnCaptureRemove"
        Me.btnCaptureRemove.Size = New System.Drawing.Size(75, 23)
        Me.btnCaptureRemove.TabIndex = 7
        Me.btnCaptureRemove.Text = "<- Remove"
        '
        'btnCaptureAdd
        '
        Me.btnCaptureAdd.Enabled = False
        Me.btnCaptureAdd.Location = New System.Drawing.Point(192, 64)
        Me.btnCaptureAdd.Name = "btnCaptureAdd"
        Me.btnCaptureAdd.Size = New System.Drawing.Size(75, 23)
        Me.btnCaptureAdd.TabIndex = 6
        Me.btnCaptureAdd.Text = "Add ->"
        '
        'txtCaptureFiles
        '
        Me.txtCaptureFiles.Enabled = False
        Me.txtCaptureFiles.Location = New System.Drawing.Point(32, 40)
        Me.txtCaptureFiles.Name = "txtCaptureFiles"
        Me.txtCaptureFiles.Size = New System.Drawing.Size(240, 21)
        Me.txtCaptureFiles.TabIndex = 4
        '
        'lblCaptureSelected
        '
        Me.lblCaptureSelected.Enabled = False
        Me.lblCaptureSelected.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCaptureSelected.Location = New System.Drawing.Point(312, 48)
        Me.lblCaptureSelected.Name = "lblCaptureSelected"
        Me.lblCaptureSelected.Size = New System.Drawing.Size(176, 24)
        Me.lblCaptureSelected.TabIndex = 2
        Me.lblCaptureSelected.Text = "Select files (maximum 8)"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(304, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(192, 32)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "This option is only available when 'Full File Scan' is selected."
        '
        'lblCaptureFiles
        '
        Me.lblCaptureFiles.Enabled = False
        Me.lblCaptureFiles.Location = New System.Drawing.Point(32, 16)
        Me.lblCaptureFiles.Name = "lblCaptureFiles"
        Me.lblCaptureFiles.Size = New System.Drawing.Size(248, 24)
        Me.lblCaptureFiles.TabIndex = 0
        Me.lblCaptureFiles.Text = "Type in the name of the test file to capture"
        '
        'UltraTabPageControl3
        '
        Me.UltraTabPageControl3.Controls.Add(Me.GroupBox5)
        Me.UltraTabPageControl3.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl3.Name = "UltraTabPageControl3"
        Me.UltraTabPageControl3.Size = New System.Drawing.Size(628, 234)
        '
        'GroupBox5
        '
        Me.GroupBox5.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox5.Controls.Add(Me.btnAddExt)
        Me.GroupBox5.Controls.Add(Me.btnAddAllExt)
        Me.GroupBox5.Controls.Add(Me.btnRemoveExt)
        Me.GroupBox5.Controls.Add(Me.btnRemoveAllExt)
        Me.GroupBox5.Controls.Add(Me.Label11)
        Me.GroupBox5.Controls.Add(Me.Label10)
        Me.GroupBox5.Controls.Add(Me.Label9)
        Me.GroupBox5.Controls.Add(Me.btnRemoveFileExt)
        Me.GroupBox5.Controls.Add(Me.btnAddNewExt)
        Me.GroupBox5.Controls.Add(Me.txtNewExt)
        Me.GroupBox5.Controls.Add(Me.Label8)
        Me.GroupBox5.Controls.Add(Me.lstFileExtSelected)
        Me.GroupBox5.Controls.Add(Me.lstFileExtAvail)
        Me.GroupBox5.Location = New System.Drawing.Point(16, 8)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(600, 216)
        Me.GroupBox5.TabIndex = 0
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "File audit types"
        '
        'btnAddExt
        '
        Me.btnAddExt.Enabled = False
        Me.btnAddExt.Location = New System.Drawing.Point(312, 48)
        Me.btnAddExt.Name = "btnAddExt"
        Me.btnAddExt.Size = New System.Drawing.Size(104, 23)
        Me.btnAddExt.TabIndex = 12
        Me.btnAddExt.Text = "Add ->"
        '
        'btnAddAllExt
        '
        Me.btnAddAllExt.Enabled = False
        Me.btnAddAllExt.Location = New System.Drawing.Point(312, 72)
        Me.btnAddAllExt.Name = "btnAddAllExt"
        Me.btnAddAllExt.Size = New System.Drawing.Size(104, 23)
        Me.btnAddAllExt.TabIndex = 11
        Me.btnAddAllExt.Text = "Add all ->>"
        '
        'btnRemoveExt
        '
        Me.btnRemoveExt.Enabled = False
        Me.btnRemoveExt.Location = New System.Drawing.Point(312, 96)
        Me.btnRemoveExt.Name = "btnRemoveExt"
        Me.btnRemoveExt.Size = New System.Drawing.Size(104, 23)
        Me.btnRemoveExt.TabIndex = 10
        Me.btnRemoveExt.Text = "<- Remove"
        '
        'btnRemoveAllExt
        '
        Me.btnRemoveAllExt.Enabled = False
        Me.btnRemoveAllExt.Location = New System.Drawing.Point(312, 120)
        Me.btnRemoveAllExt.Name = "btnRemoveAllExt"
        Me.btnRemoveAllExt.Size = New System.Drawing.Size(104, 23)
        Me.btnRemoveAllExt.TabIndex = 9
        Me.btnRemoveAllExt.Text = "<<- Remove all"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(424, 16)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(112, 24)
        Me.Label11.TabIndex = 8
        Me.Label11.Text = "Selected Extensions"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(192, 16)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(88, 24)
        Me.Label10.TabIndex = 7
        Me.Label10.Text = "File Extensions"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(32, 168)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(480, 40)
        Me.Label9.TabIndex = 6
        Me.Label9.Text = "Control what file types the agent will interrogate. Warning! The more types you in" & _
            "clude the slower the audit and the larger the audit data file - possibly unusabl" & _
            "y large."
        '
        'btnRemoveFileExt
        '
        Me.btnRemoveFileExt.Enabled = False
        Me.btnRemoveFileExt.Location = New System.Drawing.Point(64, 112)
        Me.btnRemoveFileExt.Name = "btnRemoveFileExt"
        Me.btnRemoveFileExt.Size = New System.Drawing.Size(120, 23)
        Me.btnRemoveFileExt.TabIndex = 5
        Me.btnRemoveFileExt.Text = "Remove extension"
        '
        'btnAddNewExt
        '
        Me.btnAddNewExt.Enabled = False
        Me.btnAddNewExt.Location = New System.Drawing.Point(64, 88)
        Me.btnAddNewExt.Name = "btnAddNewExt"
        Me.btnAddNewExt.Size = New System.Drawing.Size(120, 23)
        Me.btnAddNewExt.TabIndex = 4
        Me.btnAddNewExt.Text = "Add extension"
        '
        'txtNewExt
        '
        Me.txtNewExt.Location = New System.Drawing.Point(64, 64)
        Me.txtNewExt.Name = "txtNewExt"
        Me.txtNewExt.Size = New System.Drawing.Size(96, 21)
        Me.txtNewExt.TabIndex = 3
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(64, 40)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(120, 24)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "New file extension"
        '
        'lstFileExtSelected
        '
        Me.lstFileExtSelected.Location = New System.Drawing.Point(432, 40)
        Me.lstFileExtSelected.Name = "lstFileExtSelected"
        Me.lstFileExtSelected.Size = New System.Drawing.Size(104, 121)
        Me.lstFileExtSelected.TabIndex = 1
        '
        'lstFileExtAvail
        '
        Me.lstFileExtAvail.Location = New System.Drawing.Point(192, 40)
        Me.lstFileExtAvail.Name = "lstFileExtAvail"
        Me.lstFileExtAvail.Size = New System.Drawing.Size(104, 121)
        Me.lstFileExtAvail.Sorted = True
        Me.lstFileExtAvail.TabIndex = 0
        '
        'UltraTabPageControl4
        '
        Me.UltraTabPageControl4.Controls.Add(Me.GroupBox6)
        Me.UltraTabPageControl4.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl4.Name = "UltraTabPageControl4"
        Me.UltraTabPageControl4.Size = New System.Drawing.Size(628, 234)
        '
        'GroupBox6
        '
        Me.GroupBox6.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox6.Controls.Add(Me.btnRemoveAllExcluded)
        Me.GroupBox6.Controls.Add(Me.btnRemoveExcluded)
        Me.GroupBox6.Controls.Add(Me.btnAddExcluded)
        Me.GroupBox6.Controls.Add(Me.Label12)
        Me.GroupBox6.Controls.Add(Me.lstExcludedFiles)
        Me.GroupBox6.Controls.Add(Me.txtExcludedPathName)
        Me.GroupBox6.Location = New System.Drawing.Point(16, 8)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(600, 216)
        Me.GroupBox6.TabIndex = 0
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Excluded folders and files"
        '
        'btnRemoveAllExcluded
        '
        Me.btnRemoveAllExcluded.Enabled = False
        Me.btnRemoveAllExcluded.Location = New System.Drawing.Point(480, 152)
        Me.btnRemoveAllExcluded.Name = "btnRemoveAllExcluded"
        Me.btnRemoveAllExcluded.Size = New System.Drawing.Size(88, 23)
        Me.btnRemoveAllExcluded.TabIndex = 5
        Me.btnRemoveAllExcluded.Text = "Remove all"
        '
        'btnRemoveExcluded
        '
        Me.btnRemoveExcluded.Enabled = False
        Me.btnRemoveExcluded.Location = New System.Drawing.Point(480, 104)
        Me.btnRemoveExcluded.Name = "btnRemoveExcluded"
        Me.btnRemoveExcluded.Size = New System.Drawing.Size(88, 23)
        Me.btnRemoveExcluded.TabIndex = 4
        Me.btnRemoveExcluded.Text = "Remove"
        '
        'btnAddExcluded
        '
        Me.btnAddExcluded.Enabled = False
        Me.btnAddExcluded.Location = New System.Drawing.Point(480, 80)
        Me.btnAddExcluded.Name = "btnAddExcluded"
        Me.btnAddExcluded.Size = New System.Drawing.Size(88, 23)
        Me.btnAddExcluded.TabIndex = 3
        Me.btnAddExcluded.Text = "Add"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(144, 192)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(336, 16)
        Me.Label12.TabIndex = 2
        Me.Label12.Text = "Control which folders and files the agent should ignore"
        '
        'lstExcludedFiles
        '
        Me.lstExcludedFiles.Location = New System.Drawing.Point(56, 56)
        Me.lstExcludedFiles.Name = "lstExcludedFiles"
        Me.lstExcludedFiles.Size = New System.Drawing.Size(416, 121)
        Me.lstExcludedFiles.Sorted = True
        Me.lstExcludedFiles.TabIndex = 1
        '
        'txtExcludedPathName
        '
        Me.txtExcludedPathName.Location = New System.Drawing.Point(56, 24)
        Me.txtExcludedPathName.Name = "txtExcludedPathName"
        Me.txtExcludedPathName.Size = New System.Drawing.Size(416, 21)
        Me.txtExcludedPathName.TabIndex = 0
        '
        'UltraTabPageControl8
        '
        Me.UltraTabPageControl8.Controls.Add(Me.GroupBox8)
        Me.UltraTabPageControl8.Controls.Add(Me.GroupBox7)
        Me.UltraTabPageControl8.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl8.Name = "UltraTabPageControl8"
        Me.UltraTabPageControl8.Size = New System.Drawing.Size(628, 234)
        '
        'GroupBox8
        '
        Me.GroupBox8.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox8.Controls.Add(Me.Label14)
        Me.GroupBox8.Controls.Add(Me.chkUseNonWMI)
        Me.GroupBox8.Controls.Add(Me.chkUseWMI)
        Me.GroupBox8.Location = New System.Drawing.Point(16, 160)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(600, 64)
        Me.GroupBox8.TabIndex = 1
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Detection"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(72, 40)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(328, 16)
        Me.Label14.TabIndex = 3
        Me.Label14.Text = "Control the agent detection method. Default is both ON."
        '
        'chkUseNonWMI
        '
        Me.chkUseNonWMI.Location = New System.Drawing.Point(208, 16)
        Me.chkUseNonWMI.Name = "chkUseNonWMI"
        Me.chkUseNonWMI.Size = New System.Drawing.Size(120, 20)
        Me.chkUseNonWMI.TabIndex = 2
        Me.chkUseNonWMI.Text = "Use non-WMI"
        '
        'chkUseWMI
        '
        Me.chkUseWMI.Location = New System.Drawing.Point(80, 16)
        Me.chkUseWMI.Name = "chkUseWMI"
        Me.chkUseWMI.Size = New System.Drawing.Size(120, 20)
        Me.chkUseWMI.TabIndex = 1
        Me.chkUseWMI.Text = "Use WMI"
        '
        'GroupBox7
        '
        Me.GroupBox7.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox7.Controls.Add(Me.Label13)
        Me.GroupBox7.Controls.Add(Me.chkDescription)
        Me.GroupBox7.Controls.Add(Me.chkEXEType)
        Me.GroupBox7.Controls.Add(Me.chkCreateTime)
        Me.GroupBox7.Controls.Add(Me.chkLastWriteTime)
        Me.GroupBox7.Controls.Add(Me.chkCodePage)
        Me.GroupBox7.Controls.Add(Me.chkLanguageID)
        Me.GroupBox7.Controls.Add(Me.chkProductVersion)
        Me.GroupBox7.Controls.Add(Me.chkOriginalFileName)
        Me.GroupBox7.Controls.Add(Me.chkInternalName)
        Me.GroupBox7.Controls.Add(Me.chkFileVersion)
        Me.GroupBox7.Controls.Add(Me.chkMagicNumber)
        Me.GroupBox7.Controls.Add(Me.chkFileSize)
        Me.GroupBox7.Controls.Add(Me.chkLastAccessTime)
        Me.GroupBox7.Controls.Add(Me.chkProductName)
        Me.GroupBox7.Controls.Add(Me.chkCompanyName)
        Me.GroupBox7.Controls.Add(Me.chkFilePath)
        Me.GroupBox7.Location = New System.Drawing.Point(16, 8)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(600, 152)
        Me.GroupBox7.TabIndex = 0
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Gather options"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(16, 128)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(472, 16)
        Me.Label13.TabIndex = 16
        Me.Label13.Text = "Control what header file information the agent will collect"
        '
        'chkDescription
        '
        Me.chkDescription.Location = New System.Drawing.Point(432, 96)
        Me.chkDescription.Name = "chkDescription"
        Me.chkDescription.Size = New System.Drawing.Size(120, 20)
        Me.chkDescription.TabIndex = 15
        Me.chkDescription.Text = "Description"
        '
        'chkEXEType
        '
        Me.chkEXEType.Location = New System.Drawing.Point(432, 72)
        Me.chkEXEType.Name = "chkEXEType"
        Me.chkEXEType.Size = New System.Drawing.Size(120, 20)
        Me.chkEXEType.TabIndex = 14
        Me.chkEXEType.Text = "EXE type"
        '
        'chkCreateTime
        '
        Me.chkCreateTime.Location = New System.Drawing.Point(432, 48)
        Me.chkCreateTime.Name = "chkCreateTime"
        Me.chkCreateTime.Size = New System.Drawing.Size(120, 20)
        Me.chkCreateTime.TabIndex = 13
        Me.chkCreateTime.Text = "Create time"
        '
        'chkLastWriteTime
        '
        Me.chkLastWriteTime.Location = New System.Drawing.Point(304, 96)
        Me.chkLastWriteTime.Name = "chkLastWriteTime"
        Me.chkLastWriteTime.Size = New System.Drawing.Size(120, 20)
        Me.chkLastWriteTime.TabIndex = 12
        Me.chkLastWriteTime.Text = "Last write time"
        '
        'chkCodePage
        '
        Me.chkCodePage.Location = New System.Drawing.Point(304, 72)
        Me.chkCodePage.Name = "chkCodePage"
        Me.chkCodePage.Size = New System.Drawing.Size(120, 20)
        Me.chkCodePage.TabIndex = 11
        Me.chkCodePage.Text = "Code page"
        '
        'chkLanguageID
        '
        Me.chkLanguageID.Location = New System.Drawing.Point(304, 48)
        Me.chkLanguageID.Name = "chkLanguageID"
        Me.chkLanguageID.Size = New System.Drawing.Size(120, 20)
        Me.chkLanguageID.TabIndex = 10
        Me.chkLanguageID.Text = "Language ID"
        '
        'chkProductVersion
        '
        Me.chkProductVersion.Location = New System.Drawing.Point(184, 96)
        Me.chkProductVersion.Name = "chkProductVersion"
        Me.chkProductVersion.Size = New System.Drawing.Size(120, 20)
        Me.chkProductVersion.TabIndex = 9
        Me.chkProductVersion.Text = "Product version"
        '
        'chkOriginalFileName
        '
        Me.chkOriginalFileName.Location = New System.Drawing.Point(184, 72)
        Me.chkOriginalFileName.Name = "chkOriginalFileName"
        Me.chkOriginalFileName.Size = New System.Drawing.Size(120, 20)
        Me.chkOriginalFileName.TabIndex = 8
        Me.chkOriginalFileName.Text = "Original file name"
        '
        'chkInternalName
        '
        Me.chkInternalName.Location = New System.Drawing.Point(184, 48)
        Me.chkInternalName.Name = "chkInternalName"
        Me.chkInternalName.Size = New System.Drawing.Size(120, 20)
        Me.chkInternalName.TabIndex = 7
        Me.chkInternalName.Text = "Internal name"
        '
        'chkFileVersion
        '
        Me.chkFileVersion.Location = New System.Drawing.Point(64, 96)
        Me.chkFileVersion.Name = "chkFileVersion"
        Me.chkFileVersion.Size = New System.Drawing.Size(120, 20)
        Me.chkFileVersion.TabIndex = 6
        Me.chkFileVersion.Text = "File version"
        '
        'chkMagicNumber
        '
        Me.chkMagicNumber.Location = New System.Drawing.Point(64, 72)
        Me.chkMagicNumber.Name = "chkMagicNumber"
        Me.chkMagicNumber.Size = New System.Drawing.Size(120, 20)
        Me.chkMagicNumber.TabIndex = 5
        Me.chkMagicNumber.Text = "Magic number"
        '
        'chkFileSize
        '
        Me.chkFileSize.Location = New System.Drawing.Point(64, 48)
        Me.chkFileSize.Name = "chkFileSize"
        Me.chkFileSize.Size = New System.Drawing.Size(120, 20)
        Me.chkFileSize.TabIndex = 4
        Me.chkFileSize.Text = "File size"
        '
        'chkLastAccessTime
        '
        Me.chkLastAccessTime.Location = New System.Drawing.Point(432, 24)
        Me.chkLastAccessTime.Name = "chkLastAccessTime"
        Me.chkLastAccessTime.Size = New System.Drawing.Size(120, 20)
        Me.chkLastAccessTime.TabIndex = 3
        Me.chkLastAccessTime.Text = "Last access time"
        '
        'chkProductName
        '
        Me.chkProductName.Location = New System.Drawing.Point(304, 24)
        Me.chkProductName.Name = "chkProductName"
        Me.chkProductName.Size = New System.Drawing.Size(120, 20)
        Me.chkProductName.TabIndex = 2
        Me.chkProductName.Text = "Product name"
        '
        'chkCompanyName
        '
        Me.chkCompanyName.Location = New System.Drawing.Point(184, 24)
        Me.chkCompanyName.Name = "chkCompanyName"
        Me.chkCompanyName.Size = New System.Drawing.Size(120, 20)
        Me.chkCompanyName.TabIndex = 1
        Me.chkCompanyName.Text = "Company name"
        '
        'chkFilePath
        '
        Me.chkFilePath.Location = New System.Drawing.Point(64, 24)
        Me.chkFilePath.Name = "chkFilePath"
        Me.chkFilePath.Size = New System.Drawing.Size(120, 20)
        Me.chkFilePath.TabIndex = 0
        Me.chkFilePath.Text = "File path"
        '
        'UltraTabPageControl6
        '
        Me.UltraTabPageControl6.Controls.Add(Me.GroupBox9)
        Me.UltraTabPageControl6.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl6.Name = "UltraTabPageControl6"
        Me.UltraTabPageControl6.Size = New System.Drawing.Size(628, 234)
        '
        'GroupBox9
        '
        Me.GroupBox9.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox9.Controls.Add(Me.Label16)
        Me.GroupBox9.Controls.Add(Me.Label15)
        Me.GroupBox9.Controls.Add(Me.btnBrowseIniFilePath)
        Me.GroupBox9.Controls.Add(Me.txtIniFilePath)
        Me.GroupBox9.Controls.Add(Me.chkSpecifyIniPath)
        Me.GroupBox9.Location = New System.Drawing.Point(16, 8)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(600, 216)
        Me.GroupBox9.TabIndex = 0
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "INI file location"
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(32, 168)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(344, 23)
        Me.Label16.TabIndex = 4
        Me.Label16.Text = "WARNING! Do not change this unless absolutely necessary"
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(32, 104)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(344, 24)
        Me.Label15.TabIndex = 3
        Me.Label15.Text = "Control where the 'asset tag' file is located"
        '
        'btnBrowseIniFilePath
        '
        Me.btnBrowseIniFilePath.Enabled = False
        Me.btnBrowseIniFilePath.Location = New System.Drawing.Point(480, 104)
        Me.btnBrowseIniFilePath.Name = "btnBrowseIniFilePath"
        Me.btnBrowseIniFilePath.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowseIniFilePath.TabIndex = 2
        Me.btnBrowseIniFilePath.Text = "Browse"
        '
        'txtIniFilePath
        '
        Me.txtIniFilePath.Enabled = False
        Me.txtIniFilePath.Location = New System.Drawing.Point(32, 64)
        Me.txtIniFilePath.Name = "txtIniFilePath"
        Me.txtIniFilePath.Size = New System.Drawing.Size(528, 21)
        Me.txtIniFilePath.TabIndex = 1
        '
        'chkSpecifyIniPath
        '
        Me.chkSpecifyIniPath.Location = New System.Drawing.Point(32, 32)
        Me.chkSpecifyIniPath.Name = "chkSpecifyIniPath"
        Me.chkSpecifyIniPath.Size = New System.Drawing.Size(200, 20)
        Me.chkSpecifyIniPath.TabIndex = 0
        Me.chkSpecifyIniPath.Text = "Specify INI file path"
        '
        'UltraTabPageControl5
        '
        Me.UltraTabPageControl5.Controls.Add(Me.GroupBox12)
        Me.UltraTabPageControl5.Controls.Add(Me.GroupBox11)
        Me.UltraTabPageControl5.Controls.Add(Me.GroupBox10)
        Me.UltraTabPageControl5.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl5.Name = "UltraTabPageControl5"
        Me.UltraTabPageControl5.Size = New System.Drawing.Size(628, 234)
        '
        'GroupBox12
        '
        Me.GroupBox12.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox12.Controls.Add(Me.chkActivateAssetIDReset)
        Me.GroupBox12.Controls.Add(Me.Label19)
        Me.GroupBox12.Location = New System.Drawing.Point(344, 104)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(272, 120)
        Me.GroupBox12.TabIndex = 2
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Reset Asset ID"
        '
        'chkActivateAssetIDReset
        '
        Me.chkActivateAssetIDReset.Location = New System.Drawing.Point(40, 80)
        Me.chkActivateAssetIDReset.Name = "chkActivateAssetIDReset"
        Me.chkActivateAssetIDReset.Size = New System.Drawing.Size(192, 20)
        Me.chkActivateAssetIDReset.TabIndex = 2
        Me.chkActivateAssetIDReset.Text = "Activate asset ID reset"
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(8, 24)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(248, 56)
        Me.Label19.TabIndex = 1
        Me.Label19.Text = "WARNING! This option makes the agent reset the galnoFen asset ID on a PC every " & _
            "time it is run. Use only as advised by technical support."
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox11
        '
        Me.GroupBox11.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox11.Controls.Add(Me.Label18)
        Me.GroupBox11.Controls.Add(Me.btnResetAgentConfig)
        Me.GroupBox11.Location = New System.Drawing.Point(344, 8)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(272, 88)
        Me.GroupBox11.TabIndex = 1
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Agent configuration"
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(112, 32)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(144, 40)
        Me.Label18.TabIndex = 1
        Me.Label18.Text = "Reset the agent builder wizard to default settings"
        '
        'btnResetAgentConfig
        '
        Me.btnResetAgentConfig.Location = New System.Drawing.Point(24, 40)
        Me.btnResetAgentConfig.Name = "btnResetAgentConfig"
        Me.btnResetAgentConfig.Size = New System.Drawing.Size(75, 23)
        Me.btnResetAgentConfig.TabIndex = 0
        Me.btnResetAgentConfig.Text = "Reset"
        '
        'GroupBox10
        '
        Me.GroupBox10.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox10.Controls.Add(Me.rbtnUseComputerName)
        Me.GroupBox10.Controls.Add(Me.rbtnUseUniqueNum)
        Me.GroupBox10.Controls.Add(Me.rbtnUseNodeAddr)
        Me.GroupBox10.Controls.Add(Me.Label17)
        Me.GroupBox10.Location = New System.Drawing.Point(16, 8)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(320, 216)
        Me.GroupBox10.TabIndex = 0
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Agent asset ID creation"
        '
        'rbtnUseComputerName
        '
        Me.rbtnUseComputerName.Location = New System.Drawing.Point(24, 32)
        Me.rbtnUseComputerName.Name = "rbtnUseComputerName"
        Me.rbtnUseComputerName.Size = New System.Drawing.Size(264, 24)
        Me.rbtnUseComputerName.TabIndex = 7
        Me.rbtnUseComputerName.Text = "Domain (or workgroup) \ computer name"
        '
        'rbtnUseUniqueNum
        '
        Me.rbtnUseUniqueNum.Location = New System.Drawing.Point(24, 112)
        Me.rbtnUseUniqueNum.Name = "rbtnUseUniqueNum"
        Me.rbtnUseUniqueNum.Size = New System.Drawing.Size(264, 24)
        Me.rbtnUseUniqueNum.TabIndex = 6
        Me.rbtnUseUniqueNum.Text = "Unique number"
        '
        'rbtnUseNodeAddr
        '
        Me.rbtnUseNodeAddr.Location = New System.Drawing.Point(24, 72)
        Me.rbtnUseNodeAddr.Name = "rbtnUseNodeAddr"
        Me.rbtnUseNodeAddr.Size = New System.Drawing.Size(264, 24)
        Me.rbtnUseNodeAddr.TabIndex = 4
        Me.rbtnUseNodeAddr.Text = "Use node address"
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(24, 152)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(280, 40)
        Me.Label17.TabIndex = 3
        Me.Label17.Text = "Control how the agent defines a unique ID for each computer"
        '
        'UltraTabPageControl7
        '
        Me.UltraTabPageControl7.Controls.Add(Me.GroupBox4)
        Me.UltraTabPageControl7.Controls.Add(Me.GroupBox3)
        Me.UltraTabPageControl7.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl7.Name = "UltraTabPageControl7"
        Me.UltraTabPageControl7.Size = New System.Drawing.Size(628, 234)
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox4.Controls.Add(Me.Label7)
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Controls.Add(Me.Label3)
        Me.GroupBox4.Controls.Add(Me.txtTimeout)
        Me.GroupBox4.Controls.Add(Me.txtRetryAttempts)
        Me.GroupBox4.Location = New System.Drawing.Point(16, 112)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(600, 112)
        Me.GroupBox4.TabIndex = 1
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Retry options"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(168, 56)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(328, 16)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Delay between each retry (ms)"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(168, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(328, 16)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "No. of retries writing file"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(40, 88)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(456, 16)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Control how often and for how long the agent will try and write the audit data"
        '
        'txtTimeout
        '
        Me.txtTimeout.Location = New System.Drawing.Point(80, 56)
        Me.txtTimeout.Name = "txtTimeout"
        Me.txtTimeout.Size = New System.Drawing.Size(72, 21)
        Me.txtTimeout.TabIndex = 3
        '
        'txtRetryAttempts
        '
        Me.txtRetryAttempts.Location = New System.Drawing.Point(80, 24)
        Me.txtRetryAttempts.Name = "txtRetryAttempts"
        Me.txtRetryAttempts.Size = New System.Drawing.Size(72, 21)
        Me.txtRetryAttempts.TabIndex = 2
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.btnLoggingBrowse)
        Me.GroupBox3.Controls.Add(Me.txtLogFilePath)
        Me.GroupBox3.Controls.Add(Me.chkGenerateLog)
        Me.GroupBox3.Location = New System.Drawing.Point(16, 8)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(600, 96)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Agent logging"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(32, 72)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(448, 16)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Activate an error log. Use only as advised by galnoFen support staff"
        '
        'btnLoggingBrowse
        '
        Me.btnLoggingBrowse.Enabled = False
        Me.btnLoggingBrowse.Location = New System.Drawing.Point(432, 40)
        Me.btnLoggingBrowse.Name = "btnLoggingBrowse"
        Me.btnLoggingBrowse.Size = New System.Drawing.Size(75, 23)
        Me.btnLoggingBrowse.TabIndex = 2
        Me.btnLoggingBrowse.Text = "Browse"
        '
        'txtLogFilePath
        '
        Me.txtLogFilePath.Enabled = False
        Me.txtLogFilePath.Location = New System.Drawing.Point(32, 40)
        Me.txtLogFilePath.Name = "txtLogFilePath"
        Me.txtLogFilePath.Size = New System.Drawing.Size(384, 21)
        Me.txtLogFilePath.TabIndex = 1
        '
        'chkGenerateLog
        '
        Me.chkGenerateLog.Location = New System.Drawing.Point(32, 16)
        Me.chkGenerateLog.Name = "chkGenerateLog"
        Me.chkGenerateLog.Size = New System.Drawing.Size(240, 20)
        Me.chkGenerateLog.TabIndex = 0
        Me.chkGenerateLog.Text = "Agent to generate diagnostic file"
        '
        'UltraTabPageControl9
        '
        Me.UltraTabPageControl9.Controls.Add(Me.grpRemoteAuditRegistryKeys)
        Me.UltraTabPageControl9.Location = New System.Drawing.Point(2, 44)
        Me.UltraTabPageControl9.Name = "UltraTabPageControl9"
        Me.UltraTabPageControl9.Size = New System.Drawing.Size(628, 234)
        '
        'grpRemoteAuditRegistryKeys
        '
        Me.grpRemoteAuditRegistryKeys.Controls.Add(Me.btnDeleteRemoteRegKey)
        Me.grpRemoteAuditRegistryKeys.Controls.Add(Me.btnAddRemoteRegKey)
        Me.grpRemoteAuditRegistryKeys.Controls.Add(Me.ugdRemoteAuditRegistryKeys)
        Me.grpRemoteAuditRegistryKeys.Controls.Add(Me.chkCollectRemoteAuditRegistryKeysData)
        Me.grpRemoteAuditRegistryKeys.Location = New System.Drawing.Point(5, 3)
        Me.grpRemoteAuditRegistryKeys.Name = "grpRemoteAuditRegistryKeys"
        Me.grpRemoteAuditRegistryKeys.Size = New System.Drawing.Size(618, 228)
        Me.grpRemoteAuditRegistryKeys.TabIndex = 0
        Me.grpRemoteAuditRegistryKeys.TabStop = False
        Me.grpRemoteAuditRegistryKeys.Text = "Remote Audit Registry Keys:"
        '
        'btnDeleteRemoteRegKey
        '
        Me.btnDeleteRemoteRegKey.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteRemoteRegKey.Location = New System.Drawing.Point(86, 199)
        Me.btnDeleteRemoteRegKey.Name = "btnDeleteRemoteRegKey"
        Me.btnDeleteRemoteRegKey.Size = New System.Drawing.Size(75, 23)
        Me.btnDeleteRemoteRegKey.TabIndex = 7
        Me.btnDeleteRemoteRegKey.Text = "Delete"
        '
        'btnAddRemoteRegKey
        '
        Me.btnAddRemoteRegKey.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddRemoteRegKey.Location = New System.Drawing.Point(6, 199)
        Me.btnAddRemoteRegKey.Name = "btnAddRemoteRegKey"
        Me.btnAddRemoteRegKey.Size = New System.Drawing.Size(75, 23)
        Me.btnAddRemoteRegKey.TabIndex = 6
        Me.btnAddRemoteRegKey.Text = "Add"
        '
        'ugdRemoteAuditRegistryKeys
        '
        Me.ugdRemoteAuditRegistryKeys.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ugdRemoteAuditRegistryKeys.Location = New System.Drawing.Point(6, 38)
        Me.ugdRemoteAuditRegistryKeys.Name = "ugdRemoteAuditRegistryKeys"
        Me.ugdRemoteAuditRegistryKeys.Size = New System.Drawing.Size(606, 155)
        Me.ugdRemoteAuditRegistryKeys.TabIndex = 5
        '
        'chkCollectRemoteAuditRegistryKeysData
        '
        Me.chkCollectRemoteAuditRegistryKeysData.Location = New System.Drawing.Point(6, 19)
        Me.chkCollectRemoteAuditRegistryKeysData.Name = "chkCollectRemoteAuditRegistryKeysData"
        Me.chkCollectRemoteAuditRegistryKeysData.Size = New System.Drawing.Size(294, 20)
        Me.chkCollectRemoteAuditRegistryKeysData.TabIndex = 3
        Me.chkCollectRemoteAuditRegistryKeysData.Text = "Collect Audit Registry Keys Data?"
        '
        'UltraTabControl1
        '
        Me.UltraTabControl1.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl1)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl2)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl3)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl4)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl5)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl6)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl7)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl8)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl9)
        Me.UltraTabControl1.Location = New System.Drawing.Point(5, 0)
        Me.UltraTabControl1.MinTabWidth = 30
        Me.UltraTabControl1.Name = "UltraTabControl1"
        Me.UltraTabControl1.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.UltraTabControl1.ShowTabListButton = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraTabControl1.Size = New System.Drawing.Size(632, 280)
        Me.UltraTabControl1.TabIndex = 0
        Me.UltraTabControl1.TabLayoutStyle = Infragistics.Win.UltraWinTabs.TabLayoutStyle.MultiRowSizeToFit
        UltraTab1.TabPage = Me.UltraTabPageControl1
        UltraTab1.Text = "File tracking"
        UltraTab2.TabPage = Me.UltraTabPageControl2
        UltraTab2.Text = "File capture"
        UltraTab3.TabPage = Me.UltraTabPageControl3
        UltraTab3.Text = "File audit types"
        UltraTab4.TabPage = Me.UltraTabPageControl4
        UltraTab4.Text = "Excluded folders and files"
        UltraTab5.TabPage = Me.UltraTabPageControl8
        UltraTab5.Text = "Gather options && detection"
        UltraTab6.TabPage = Me.UltraTabPageControl6
        UltraTab6.Text = "INI location"
        UltraTab7.TabPage = Me.UltraTabPageControl5
        UltraTab7.Text = "Agent ID && agent config"
        UltraTab8.TabPage = Me.UltraTabPageControl7
        UltraTab8.Text = "Logging && retry options"
        UltraTab10.TabPage = Me.UltraTabPageControl9
        UltraTab10.Tag = "RemoteAuditRegistryKey"
        UltraTab10.Text = "Audit Registry Keys"
        Me.UltraTabControl1.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2, UltraTab3, UltraTab4, UltraTab5, UltraTab6, UltraTab7, UltraTab8, UltraTab10})
        Me.UltraTabControl1.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(628, 234)
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.Location = New System.Drawing.Point(552, 288)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(80, 23)
        Me.btnHelp.TabIndex = 1
        Me.btnHelp.Text = "Help"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(376, 288)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 23)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(464, 288)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        '
        'frmAdvanced
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(642, 318)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.UltraTabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.Name = "frmAdvanced"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Advanced options"
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.TrackGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTrackFiles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.grpLocation.ResumeLayout(False)
        Me.grpLocation.PerformLayout()
        CType(Me.txtLocation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CaptureGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCaptureFiles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl3.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.txtNewExt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl4.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        CType(Me.txtExcludedPathName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl8.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.UltraTabPageControl6.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        CType(Me.txtIniFilePath, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl5.ResumeLayout(False)
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox10.ResumeLayout(False)
        Me.UltraTabPageControl7.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.txtTimeout, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtRetryAttempts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.txtLogFilePath, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl9.ResumeLayout(False)
        Me.grpRemoteAuditRegistryKeys.ResumeLayout(False)
        CType(Me.ugdRemoteAuditRegistryKeys, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
