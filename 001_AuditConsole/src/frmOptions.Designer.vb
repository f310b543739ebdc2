Partial Class frmOptions
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnHelp As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnOK As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnCancel As Infragistics.Win.Misc.UltraButton
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl4 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl5 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lstTraceLevel As System.Windows.Forms.ListBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnLogFileBrowse As Infragistics.Win.Misc.UltraButton
    Friend WithEvents txtLogFileName As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents UltraTabPageControl6 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnAddColorScheme As Infragistics.Win.Misc.UltraButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents picMainColor As Infragistics.Win.UltraWinEditors.UltraColorPicker
    Friend WithEvents txtColorSchemeName As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents picAltColor As Infragistics.Win.UltraWinEditors.UltraColorPicker
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnDeleteColorScheme As Infragistics.Win.Misc.UltraButton
    Friend WithEvents ColorGrid As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents UltraTabControl1 As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents chkKeepAutoImportLog As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents chkDeleteLoginRecords As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtDeleteLoginNumDays As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtUpdateLoginNumDays As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents chkUpdatePrimaryUserLogin As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents txtADUserName As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtADPassword As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtLDAP As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents chkUseNetBIOS As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkUseActiveDirectory As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkUseNameIPAddressList As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents grpActiveDirectory As System.Windows.Forms.GroupBox
    Friend WithEvents btnUpdateIPAddressList As Infragistics.Win.Misc.UltraButton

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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim EditorButton3 As Infragistics.Win.UltraWinEditors.SpinEditorButton = New Infragistics.Win.UltraWinEditors.SpinEditorButton
        Dim EditorButton4 As Infragistics.Win.UltraWinEditors.SpinEditorButton = New Infragistics.Win.UltraWinEditors.SpinEditorButton
        Dim UltraTab7 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab4 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab5 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Me.UltraTabPageControl4 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtUpdateLoginNumDays = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.chkUpdatePrimaryUserLogin = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtDeleteLoginNumDays = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.chkDeleteLoginRecords = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.UltraTabPageControl5 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.lstTraceLevel = New System.Windows.Forms.ListBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.btnLogFileBrowse = New Infragistics.Win.Misc.UltraButton
        Me.txtLogFileName = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.UltraTabPageControl6 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.btnAddColorScheme = New Infragistics.Win.Misc.UltraButton
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.picMainColor = New Infragistics.Win.UltraWinEditors.UltraColorPicker
        Me.txtColorSchemeName = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Label1 = New System.Windows.Forms.Label
        Me.picAltColor = New Infragistics.Win.UltraWinEditors.UltraColorPicker
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.btnDeleteColorScheme = New Infragistics.Win.Misc.UltraButton
        Me.ColorGrid = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.Label4 = New System.Windows.Forms.Label
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.chkKeepAutoImportLog = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.grpActiveDirectory = New System.Windows.Forms.GroupBox
        Me.txtADUserName = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtADPassword = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.txtLDAP = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.btnUpdateIPAddressList = New Infragistics.Win.Misc.UltraButton
        Me.chkUseNameIPAddressList = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkUseActiveDirectory = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkUseNetBIOS = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.btnHelp = New Infragistics.Win.Misc.UltraButton
        Me.btnOK = New Infragistics.Win.Misc.UltraButton
        Me.btnCancel = New Infragistics.Win.Misc.UltraButton
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.UltraTabControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.UltraTabPageControl4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.txtUpdateLoginNumDays, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDeleteLoginNumDays, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl5.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.txtLogFileName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl6.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.picMainColor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtColorSchemeName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picAltColor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.ColorGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.UltraTabPageControl2.SuspendLayout()
        Me.grpActiveDirectory.SuspendLayout()
        CType(Me.txtADUserName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtADPassword, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLDAP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox6.SuspendLayout()
        CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl4
        '
        Me.UltraTabPageControl4.Controls.Add(Me.GroupBox5)
        Me.UltraTabPageControl4.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl4.Name = "UltraTabPageControl4"
        Me.UltraTabPageControl4.Size = New System.Drawing.Size(468, 270)
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label10)
        Me.GroupBox5.Controls.Add(Me.txtUpdateLoginNumDays)
        Me.GroupBox5.Controls.Add(Me.chkUpdatePrimaryUserLogin)
        Me.GroupBox5.Controls.Add(Me.Label9)
        Me.GroupBox5.Controls.Add(Me.txtDeleteLoginNumDays)
        Me.GroupBox5.Controls.Add(Me.chkDeleteLoginRecords)
        Me.GroupBox5.Location = New System.Drawing.Point(6, 8)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(456, 248)
        Me.GroupBox5.TabIndex = 0
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Console settings"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(344, 40)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(80, 23)
        Me.Label10.TabIndex = 5
        Me.Label10.Text = "Days"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtUpdateLoginNumDays
        '
        Me.txtUpdateLoginNumDays.ButtonsRight.Add(EditorButton3)
        Me.txtUpdateLoginNumDays.Location = New System.Drawing.Point(280, 40)
        Me.txtUpdateLoginNumDays.MaskInput = "nnn"
        Me.txtUpdateLoginNumDays.MaxValue = 999
        Me.txtUpdateLoginNumDays.MinValue = 1
        Me.txtUpdateLoginNumDays.Name = "txtUpdateLoginNumDays"
        Me.txtUpdateLoginNumDays.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.txtUpdateLoginNumDays.Size = New System.Drawing.Size(56, 21)
        Me.txtUpdateLoginNumDays.TabIndex = 4
        Me.txtUpdateLoginNumDays.Value = 1
        '
        'chkUpdatePrimaryUserLogin
        '
        Me.chkUpdatePrimaryUserLogin.Location = New System.Drawing.Point(48, 40)
        Me.chkUpdatePrimaryUserLogin.Name = "chkUpdatePrimaryUserLogin"
        Me.chkUpdatePrimaryUserLogin.Size = New System.Drawing.Size(208, 20)
        Me.chkUpdatePrimaryUserLogin.TabIndex = 3
        Me.chkUpdatePrimaryUserLogin.Text = "Update primary user logins for last"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(344, 80)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(80, 23)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "Days"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtDeleteLoginNumDays
        '
        Me.txtDeleteLoginNumDays.ButtonsRight.Add(EditorButton4)
        Me.txtDeleteLoginNumDays.Location = New System.Drawing.Point(280, 80)
        Me.txtDeleteLoginNumDays.MaskInput = "nnn"
        Me.txtDeleteLoginNumDays.MaxValue = 999
        Me.txtDeleteLoginNumDays.MinValue = 1
        Me.txtDeleteLoginNumDays.Name = "txtDeleteLoginNumDays"
        Me.txtDeleteLoginNumDays.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.txtDeleteLoginNumDays.Size = New System.Drawing.Size(56, 21)
        Me.txtDeleteLoginNumDays.TabIndex = 1
        Me.txtDeleteLoginNumDays.Value = 1
        '
        'chkDeleteLoginRecords
        '
        Me.chkDeleteLoginRecords.Location = New System.Drawing.Point(48, 80)
        Me.chkDeleteLoginRecords.Name = "chkDeleteLoginRecords"
        Me.chkDeleteLoginRecords.Size = New System.Drawing.Size(208, 20)
        Me.chkDeleteLoginRecords.TabIndex = 0
        Me.chkDeleteLoginRecords.Text = "Delete login records older than"
        '
        'UltraTabPageControl5
        '
        Me.UltraTabPageControl5.Controls.Add(Me.GroupBox3)
        Me.UltraTabPageControl5.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl5.Name = "UltraTabPageControl5"
        Me.UltraTabPageControl5.Size = New System.Drawing.Size(468, 270)
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.lstTraceLevel)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.btnLogFileBrowse)
        Me.GroupBox3.Controls.Add(Me.txtLogFileName)
        Me.GroupBox3.Location = New System.Drawing.Point(6, 8)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(456, 232)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Console logging"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(120, 64)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(312, 48)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "Once a selection has been made, galnoFen must be restarted for the new settings" & _
            " to take affect"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lstTraceLevel
        '
        Me.lstTraceLevel.Location = New System.Drawing.Point(32, 48)
        Me.lstTraceLevel.Name = "lstTraceLevel"
        Me.lstTraceLevel.Size = New System.Drawing.Size(80, 82)
        Me.lstTraceLevel.TabIndex = 6
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(32, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(112, 23)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Logging level"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(32, 176)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(304, 48)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Do not leave the logging function activated as over a short period of time it wil" & _
            "l create a very large log file"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnLogFileBrowse
        '
        Me.btnLogFileBrowse.Enabled = False
        Me.btnLogFileBrowse.Location = New System.Drawing.Point(352, 176)
        Me.btnLogFileBrowse.Name = "btnLogFileBrowse"
        Me.btnLogFileBrowse.TabIndex = 2
        Me.btnLogFileBrowse.Text = "Browse"
        '
        'txtLogFileName
        '
        Me.txtLogFileName.Enabled = False
        Me.txtLogFileName.Location = New System.Drawing.Point(32, 144)
        Me.txtLogFileName.Name = "txtLogFileName"
        Me.txtLogFileName.Size = New System.Drawing.Size(400, 21)
        Me.txtLogFileName.TabIndex = 1
        '
        'UltraTabPageControl6
        '
        Me.UltraTabPageControl6.Controls.Add(Me.GroupBox2)
        Me.UltraTabPageControl6.Controls.Add(Me.GroupBox1)
        Me.UltraTabPageControl6.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl6.Name = "UltraTabPageControl6"
        Me.UltraTabPageControl6.Size = New System.Drawing.Size(468, 270)
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.btnAddColorScheme)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.picMainColor)
        Me.GroupBox2.Controls.Add(Me.txtColorSchemeName)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.picAltColor)
        Me.GroupBox2.Location = New System.Drawing.Point(264, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(200, 232)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Add New Color Scheme"
        '
        'btnAddColorScheme
        '
        Me.btnAddColorScheme.Enabled = False
        Me.btnAddColorScheme.Location = New System.Drawing.Point(64, 200)
        Me.btnAddColorScheme.Name = "btnAddColorScheme"
        Me.btnAddColorScheme.TabIndex = 6
        Me.btnAddColorScheme.Text = "Add"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(24, 144)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(136, 23)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Alternate Color"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(24, 88)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(136, 23)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Main Color"
        '
        'picMainColor
        '
        Me.picMainColor.DefaultColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.picMainColor.Location = New System.Drawing.Point(24, 112)
        Me.picMainColor.Name = "picMainColor"
        Me.picMainColor.TabIndex = 3
        Me.picMainColor.Text = "224, 224, 224"
        '
        'txtColorSchemeName
        '
        Me.txtColorSchemeName.Location = New System.Drawing.Point(24, 48)
        Me.txtColorSchemeName.Name = "txtColorSchemeName"
        Me.txtColorSchemeName.Size = New System.Drawing.Size(152, 21)
        Me.txtColorSchemeName.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(24, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(136, 23)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "New Scheme Name"
        '
        'picAltColor
        '
        Me.picAltColor.Color = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.picAltColor.Location = New System.Drawing.Point(24, 168)
        Me.picAltColor.Name = "picAltColor"
        Me.picAltColor.TabIndex = 5
        Me.picAltColor.Text = "224, 224, 224"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.btnDeleteColorScheme)
        Me.GroupBox1.Controls.Add(Me.ColorGrid)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(248, 232)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Color Schemes"
        '
        'btnDeleteColorScheme
        '
        Me.btnDeleteColorScheme.Enabled = False
        Me.btnDeleteColorScheme.Location = New System.Drawing.Point(160, 200)
        Me.btnDeleteColorScheme.Name = "btnDeleteColorScheme"
        Me.btnDeleteColorScheme.TabIndex = 2
        Me.btnDeleteColorScheme.Text = "Delete"
        '
        'ColorGrid
        '
        Me.ColorGrid.Location = New System.Drawing.Point(16, 48)
        Me.ColorGrid.Name = "ColorGrid"
        Me.ColorGrid.Size = New System.Drawing.Size(224, 144)
        Me.ColorGrid.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(24, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(136, 23)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Select Color Scheme"
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.GroupBox4)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(2, 24)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(468, 270)
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox4.Controls.Add(Me.Label8)
        Me.GroupBox4.Controls.Add(Me.chkKeepAutoImportLog)
        Me.GroupBox4.Location = New System.Drawing.Point(6, 8)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(456, 128)
        Me.GroupBox4.TabIndex = 0
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Import history"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(24, 32)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(424, 40)
        Me.Label8.TabIndex = 22
        Me.Label8.Text = "This option keeps a history of audit files imported into the database. To view th" & _
            "e history go Reports > Standard > All > Hardware > Import history"
        '
        'chkKeepAutoImportLog
        '
        Me.chkKeepAutoImportLog.Location = New System.Drawing.Point(24, 80)
        Me.chkKeepAutoImportLog.Name = "chkKeepAutoImportLog"
        Me.chkKeepAutoImportLog.Size = New System.Drawing.Size(200, 20)
        Me.chkKeepAutoImportLog.TabIndex = 21
        Me.chkKeepAutoImportLog.Text = "Keep import history"
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.grpActiveDirectory)
        Me.UltraTabPageControl2.Controls.Add(Me.GroupBox6)
        Me.UltraTabPageControl2.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        Me.UltraTabPageControl2.Size = New System.Drawing.Size(468, 270)
        '
        'grpActiveDirectory
        '
        Me.grpActiveDirectory.Controls.Add(Me.txtADUserName)
        Me.grpActiveDirectory.Controls.Add(Me.txtADPassword)
        Me.grpActiveDirectory.Controls.Add(Me.Label11)
        Me.grpActiveDirectory.Controls.Add(Me.Label12)
        Me.grpActiveDirectory.Controls.Add(Me.Label13)
        Me.grpActiveDirectory.Controls.Add(Me.txtLDAP)
        Me.grpActiveDirectory.Location = New System.Drawing.Point(6, 128)
        Me.grpActiveDirectory.Name = "grpActiveDirectory"
        Me.grpActiveDirectory.Size = New System.Drawing.Size(456, 128)
        Me.grpActiveDirectory.TabIndex = 1
        Me.grpActiveDirectory.TabStop = False
        Me.grpActiveDirectory.Text = "Active Directory"
        '
        'txtADUserName
        '
        Me.txtADUserName.Enabled = False
        Me.txtADUserName.Location = New System.Drawing.Point(144, 53)
        Me.txtADUserName.Name = "txtADUserName"
        Me.txtADUserName.Size = New System.Drawing.Size(248, 21)
        Me.txtADUserName.TabIndex = 6
        '
        'txtADPassword
        '
        Me.txtADPassword.Enabled = False
        Me.txtADPassword.Location = New System.Drawing.Point(144, 77)
        Me.txtADPassword.Name = "txtADPassword"
        Me.txtADPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtADPassword.Size = New System.Drawing.Size(248, 21)
        Me.txtADPassword.TabIndex = 8
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(32, 53)
        Me.Label11.Name = "Label11"
        Me.Label11.TabIndex = 10
        Me.Label11.Text = "User name"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(32, 77)
        Me.Label12.Name = "Label12"
        Me.Label12.TabIndex = 9
        Me.Label12.Text = "Password"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(32, 29)
        Me.Label13.Name = "Label13"
        Me.Label13.TabIndex = 7
        Me.Label13.Text = "LDAP://"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtLDAP
        '
        Me.txtLDAP.Enabled = False
        Me.txtLDAP.Location = New System.Drawing.Point(144, 29)
        Me.txtLDAP.Name = "txtLDAP"
        Me.txtLDAP.Size = New System.Drawing.Size(248, 21)
        Me.txtLDAP.TabIndex = 5
        Me.txtLDAP.Text = "mynetwork.local"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.btnUpdateIPAddressList)
        Me.GroupBox6.Controls.Add(Me.chkUseNameIPAddressList)
        Me.GroupBox6.Controls.Add(Me.chkUseActiveDirectory)
        Me.GroupBox6.Controls.Add(Me.chkUseNetBIOS)
        Me.GroupBox6.Location = New System.Drawing.Point(6, 8)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(456, 120)
        Me.GroupBox6.TabIndex = 0
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Scan network method"
        '
        'btnUpdateIPAddressList
        '
        Me.btnUpdateIPAddressList.Enabled = False
        Me.btnUpdateIPAddressList.Location = New System.Drawing.Point(344, 88)
        Me.btnUpdateIPAddressList.Name = "btnUpdateIPAddressList"
        Me.btnUpdateIPAddressList.TabIndex = 7
        Me.btnUpdateIPAddressList.Text = "Range"
        '
        'chkUseNameIPAddressList
        '
        Me.chkUseNameIPAddressList.Location = New System.Drawing.Point(112, 88)
        Me.chkUseNameIPAddressList.Name = "chkUseNameIPAddressList"
        Me.chkUseNameIPAddressList.Size = New System.Drawing.Size(192, 20)
        Me.chkUseNameIPAddressList.TabIndex = 6
        Me.chkUseNameIPAddressList.Text = "Use IP address list"
        '
        'chkUseActiveDirectory
        '
        Me.chkUseActiveDirectory.Location = New System.Drawing.Point(112, 56)
        Me.chkUseActiveDirectory.Name = "chkUseActiveDirectory"
        Me.chkUseActiveDirectory.Size = New System.Drawing.Size(192, 20)
        Me.chkUseActiveDirectory.TabIndex = 5
        Me.chkUseActiveDirectory.Text = "Use Active Directory"
        '
        'chkUseNetBIOS
        '
        Me.chkUseNetBIOS.Location = New System.Drawing.Point(112, 24)
        Me.chkUseNetBIOS.Name = "chkUseNetBIOS"
        Me.chkUseNetBIOS.Size = New System.Drawing.Size(192, 20)
        Me.chkUseNetBIOS.TabIndex = 4
        Me.chkUseNetBIOS.Text = "Use NetBIOS"
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(48, 304)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.TabIndex = 1
        Me.btnHelp.Text = "Help"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(264, 304)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(352, 304)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(468, 270)
        '
        'UltraTabControl1
        '
        Me.UltraTabControl1.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl4)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl5)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl6)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl1)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl2)
        Me.UltraTabControl1.Location = New System.Drawing.Point(0, 0)
        Me.UltraTabControl1.Name = "UltraTabControl1"
        Me.UltraTabControl1.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.UltraTabControl1.Size = New System.Drawing.Size(472, 296)
        Me.UltraTabControl1.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraTabControl1.TabIndex = 0
        Me.UltraTabControl1.TabLayoutStyle = CType(6, Infragistics.Win.UltraWinTabs.TabLayoutStyle)
        UltraTab7.Key = "Console Settings"
        UltraTab7.TabPage = Me.UltraTabPageControl4
        UltraTab7.Text = "Console settings"
        UltraTab2.Key = "Logging"
        UltraTab2.TabPage = Me.UltraTabPageControl5
        UltraTab2.Text = "Console logging"
        UltraTab3.Key = "Grid Colors"
        UltraTab3.TabPage = Me.UltraTabPageControl6
        UltraTab3.Text = "Grid colors"
        UltraTab4.Key = "Import history"
        UltraTab4.TabPage = Me.UltraTabPageControl1
        UltraTab4.Text = "Import history"
        UltraTab5.Key = "Remote audit"
        UltraTab5.TabPage = Me.UltraTabPageControl2
        UltraTab5.Text = "Scan network"
        Me.UltraTabControl1.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab7, UltraTab2, UltraTab3, UltraTab4, UltraTab5})
        '
        'frmOptions
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(470, 332)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.UltraTabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.Name = "frmOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Options"
        Me.UltraTabPageControl4.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        CType(Me.txtUpdateLoginNumDays, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDeleteLoginNumDays, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl5.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.txtLogFileName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl6.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.picMainColor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtColorSchemeName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picAltColor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.ColorGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.UltraTabPageControl2.ResumeLayout(False)
        Me.grpActiveDirectory.ResumeLayout(False)
        CType(Me.txtADUserName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtADPassword, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLDAP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
