Partial Class frmOpenDatabase
    Inherits System.Windows.Forms.Form

    Private WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnOpen As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnCancel As Infragistics.Win.Misc.UltraButton
    Friend WithEvents UltraTabControl1 As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl3 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btnBrowse As Infragistics.Win.Misc.UltraButton
    Friend WithEvents txtJetFileName As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents chkUseMSDE As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtSQLDatabaseName As System.Windows.Forms.TextBox
    Friend WithEvents rbtnSQLUserPassword As System.Windows.Forms.RadioButton
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtSQLPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtSQLUserName As System.Windows.Forms.TextBox
    Friend WithEvents rbtnSQLNTIntregrated As System.Windows.Forms.RadioButton
    Friend WithEvents txtSQLServerName As System.Windows.Forms.TextBox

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
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.btnBrowse = New Infragistics.Win.Misc.UltraButton
        Me.txtJetFileName = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.chkUseMSDE = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.Label10 = New System.Windows.Forms.Label
        Me.UltraTabPageControl3 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.rbtnSQLNTIntregrated = New System.Windows.Forms.RadioButton
        Me.Label13 = New System.Windows.Forms.Label
        Me.txtSQLServerName = New System.Windows.Forms.TextBox
        Me.txtSQLDatabaseName = New System.Windows.Forms.TextBox
        Me.rbtnSQLUserPassword = New System.Windows.Forms.RadioButton
        Me.Label14 = New System.Windows.Forms.Label
        Me.txtSQLPassword = New System.Windows.Forms.TextBox
        Me.txtSQLUserName = New System.Windows.Forms.TextBox
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.btnOpen = New Infragistics.Win.Misc.UltraButton
        Me.btnCancel = New Infragistics.Win.Misc.UltraButton
        Me.UltraTabControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.UltraTabPageControl1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.UltraTabPageControl2.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.UltraTabPageControl3.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.GroupBox4)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(2, 24)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(468, 150)
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox4.Controls.Add(Me.btnBrowse)
        Me.GroupBox4.Controls.Add(Me.txtJetFileName)
        Me.GroupBox4.Controls.Add(Me.Label8)
        Me.GroupBox4.Location = New System.Drawing.Point(2, 8)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(464, 140)
        Me.GroupBox4.TabIndex = 4
        Me.GroupBox4.TabStop = False
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(368, 88)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.TabIndex = 4
        Me.btnBrowse.Text = "Browse"
        '
        'txtJetFileName
        '
        Me.txtJetFileName.Location = New System.Drawing.Point(96, 40)
        Me.txtJetFileName.Name = "txtJetFileName"
        Me.txtJetFileName.Size = New System.Drawing.Size(352, 20)
        Me.txtJetFileName.TabIndex = 1
        Me.txtJetFileName.Text = ""
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 40)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(80, 20)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "File name"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.GroupBox5)
        Me.UltraTabPageControl2.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        Me.UltraTabPageControl2.Size = New System.Drawing.Size(468, 150)
        '
        'GroupBox5
        '
        Me.GroupBox5.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox5.Controls.Add(Me.Label9)
        Me.GroupBox5.Controls.Add(Me.chkUseMSDE)
        Me.GroupBox5.Controls.Add(Me.Label10)
        Me.GroupBox5.Location = New System.Drawing.Point(0, 8)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(464, 140)
        Me.GroupBox5.TabIndex = 4
        Me.GroupBox5.TabStop = False
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(8, 16)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(448, 48)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "This database option requires that 'MSDE for galnoFen' has been installed on th" & _
            "is computer . If this database option is not required, select one of the other t" & _
            "abs."
        '
        'chkUseMSDE
        '
        Me.chkUseMSDE.Location = New System.Drawing.Point(16, 112)
        Me.chkUseMSDE.Name = "chkUseMSDE"
        Me.chkUseMSDE.Size = New System.Drawing.Size(216, 20)
        Me.chkUseMSDE.TabIndex = 3
        Me.chkUseMSDE.Text = "Use MSDE for galnoFen"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(8, 63)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(448, 40)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "If this database option is required and 'MSDE for galnoFen' has not been instal" & _
            "led, select 'Cancel' and install before proceeding."
        '
        'UltraTabPageControl3
        '
        Me.UltraTabPageControl3.Controls.Add(Me.GroupBox6)
        Me.UltraTabPageControl3.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl3.Name = "UltraTabPageControl3"
        Me.UltraTabPageControl3.Size = New System.Drawing.Size(468, 150)
        '
        'GroupBox6
        '
        Me.GroupBox6.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox6.Controls.Add(Me.Label11)
        Me.GroupBox6.Controls.Add(Me.Label12)
        Me.GroupBox6.Controls.Add(Me.rbtnSQLNTIntregrated)
        Me.GroupBox6.Controls.Add(Me.Label13)
        Me.GroupBox6.Controls.Add(Me.txtSQLServerName)
        Me.GroupBox6.Controls.Add(Me.txtSQLDatabaseName)
        Me.GroupBox6.Controls.Add(Me.rbtnSQLUserPassword)
        Me.GroupBox6.Controls.Add(Me.Label14)
        Me.GroupBox6.Controls.Add(Me.txtSQLPassword)
        Me.GroupBox6.Controls.Add(Me.txtSQLUserName)
        Me.GroupBox6.Location = New System.Drawing.Point(0, 8)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(464, 140)
        Me.GroupBox6.TabIndex = 5
        Me.GroupBox6.TabStop = False
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(240, 16)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(88, 23)
        Me.Label11.TabIndex = 8
        Me.Label11.Text = "Database name"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(8, 16)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(88, 23)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Server name"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'rbtnSQLNTIntregrated
        '
        Me.rbtnSQLNTIntregrated.Checked = True
        Me.rbtnSQLNTIntregrated.Location = New System.Drawing.Point(24, 48)
        Me.rbtnSQLNTIntregrated.Name = "rbtnSQLNTIntregrated"
        Me.rbtnSQLNTIntregrated.Size = New System.Drawing.Size(232, 24)
        Me.rbtnSQLNTIntregrated.TabIndex = 5
        Me.rbtnSQLNTIntregrated.TabStop = True
        Me.rbtnSQLNTIntregrated.Text = "Use Windows NT Integrated security"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(248, 104)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(80, 23)
        Me.Label13.TabIndex = 5
        Me.Label13.Text = "Password:"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtSQLServerName
        '
        Me.txtSQLServerName.Location = New System.Drawing.Point(104, 16)
        Me.txtSQLServerName.Name = "txtSQLServerName"
        Me.txtSQLServerName.Size = New System.Drawing.Size(128, 20)
        Me.txtSQLServerName.TabIndex = 3
        Me.txtSQLServerName.Text = "(local)"
        '
        'txtSQLDatabaseName
        '
        Me.txtSQLDatabaseName.Location = New System.Drawing.Point(336, 16)
        Me.txtSQLDatabaseName.Name = "txtSQLDatabaseName"
        Me.txtSQLDatabaseName.Size = New System.Drawing.Size(104, 20)
        Me.txtSQLDatabaseName.TabIndex = 4
        Me.txtSQLDatabaseName.Text = ""
        '
        'rbtnSQLUserPassword
        '
        Me.rbtnSQLUserPassword.Location = New System.Drawing.Point(24, 72)
        Me.rbtnSQLUserPassword.Name = "rbtnSQLUserPassword"
        Me.rbtnSQLUserPassword.Size = New System.Drawing.Size(232, 24)
        Me.rbtnSQLUserPassword.TabIndex = 6
        Me.rbtnSQLUserPassword.Text = "Use a specific user name and password"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(8, 104)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(88, 23)
        Me.Label14.TabIndex = 4
        Me.Label14.Text = "User name:"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtSQLPassword
        '
        Me.txtSQLPassword.Enabled = False
        Me.txtSQLPassword.Location = New System.Drawing.Point(336, 104)
        Me.txtSQLPassword.Name = "txtSQLPassword"
        Me.txtSQLPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtSQLPassword.Size = New System.Drawing.Size(104, 20)
        Me.txtSQLPassword.TabIndex = 8
        Me.txtSQLPassword.Text = ""
        '
        'txtSQLUserName
        '
        Me.txtSQLUserName.Enabled = False
        Me.txtSQLUserName.Location = New System.Drawing.Point(104, 104)
        Me.txtSQLUserName.Name = "txtSQLUserName"
        Me.txtSQLUserName.Size = New System.Drawing.Size(128, 20)
        Me.txtSQLUserName.TabIndex = 7
        Me.txtSQLUserName.Text = ""
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.DefaultExt = "mdb"
        Me.OpenFileDialog1.Filter = "Jet Files|*.mdb"
        Me.OpenFileDialog1.Title = "Select Jet Database"
        '
        'btnOpen
        '
        Me.btnOpen.Location = New System.Drawing.Point(320, 192)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.TabIndex = 1
        Me.btnOpen.Text = "Open"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(400, 192)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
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
        Me.UltraTabControl1.ShowTabListButton = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraTabControl1.Size = New System.Drawing.Size(472, 176)
        Me.UltraTabControl1.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraTabControl1.TabIndex = 3
        UltraTab1.TabPage = Me.UltraTabPageControl1
        UltraTab1.Text = "Access/Jet"
        UltraTab2.TabPage = Me.UltraTabPageControl2
        UltraTab2.Text = "MSDE"
        UltraTab3.TabPage = Me.UltraTabPageControl3
        UltraTab3.Text = "SQL server"
        Me.UltraTabControl1.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2, UltraTab3})
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(468, 150)
        '
        'frmOpenDatabase
        '
        Me.AcceptButton = Me.btnOpen
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(488, 224)
        Me.Controls.Add(Me.UltraTabControl1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOpen)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOpenDatabase"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Open database"
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.UltraTabPageControl2.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.UltraTabPageControl3.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
