<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddComputer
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblAssetID = New System.Windows.Forms.Label()
        Me.txtAssetID = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.btnOK = New Infragistics.Win.Misc.UltraButton()
        Me.chkWindows = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chLinux = New System.Windows.Forms.RadioButton()
        Me.chkMac = New System.Windows.Forms.RadioButton()
        Me.lblPrimaryLogin = New System.Windows.Forms.Label()
        Me.lblPrimaryFullName = New System.Windows.Forms.Label()
        Me.lblSecondaryLogin = New System.Windows.Forms.Label()
        Me.lblSecondaryFullName = New System.Windows.Forms.Label()
        Me.lblDepartment = New System.Windows.Forms.Label()
        Me.lblProject = New System.Windows.Forms.Label()
        Me.lblBuilding = New System.Windows.Forms.Label()
        Me.lblRoom = New System.Windows.Forms.Label()
        Me.txtPrimaryLogin = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.txtPrimaryFullName = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.txtSecondaryLogin = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.txtSecondaryFullName = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.txtDepartment = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.txtProject = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.txtBuilding = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.txtRoom = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.btnClose = New Infragistics.Win.Misc.UltraButton()
        Me.btnHelp = New Infragistics.Win.Misc.UltraButton()
        CType(Me.txtAssetID, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.txtPrimaryLogin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPrimaryFullName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSecondaryLogin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSecondaryFullName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDepartment, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtProject, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBuilding, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtRoom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblAssetID
        '
        Me.lblAssetID.Location = New System.Drawing.Point(8, 16)
        Me.lblAssetID.Name = "lblAssetID"
        Me.lblAssetID.Size = New System.Drawing.Size(128, 23)
        Me.lblAssetID.TabIndex = 0
        Me.lblAssetID.Text = "Asset ID"
        Me.lblAssetID.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtAssetID
        '
        Me.txtAssetID.Location = New System.Drawing.Point(144, 16)
        Me.txtAssetID.MaxLength = 60
        Me.txtAssetID.Name = "txtAssetID"
        Me.txtAssetID.Size = New System.Drawing.Size(160, 21)
        Me.txtAssetID.TabIndex = 1
        '
        'btnOK
        '
        Me.btnOK.Enabled = False
        Me.btnOK.Location = New System.Drawing.Point(200, 240)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        '
        'chkWindows
        '
        Me.chkWindows.Location = New System.Drawing.Point(24, 32)
        Me.chkWindows.Name = "chkWindows"
        Me.chkWindows.Size = New System.Drawing.Size(96, 24)
        Me.chkWindows.TabIndex = 3
        Me.chkWindows.Text = "Windows"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chLinux)
        Me.GroupBox1.Controls.Add(Me.chkMac)
        Me.GroupBox1.Controls.Add(Me.chkWindows)
        Me.GroupBox1.Location = New System.Drawing.Point(312, 40)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(128, 144)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Computer type"
        '
        'chLinux
        '
        Me.chLinux.Location = New System.Drawing.Point(24, 96)
        Me.chLinux.Name = "chLinux"
        Me.chLinux.Size = New System.Drawing.Size(96, 24)
        Me.chLinux.TabIndex = 5
        Me.chLinux.Text = "Linux"
        '
        'chkMac
        '
        Me.chkMac.Location = New System.Drawing.Point(24, 64)
        Me.chkMac.Name = "chkMac"
        Me.chkMac.Size = New System.Drawing.Size(96, 24)
        Me.chkMac.TabIndex = 4
        Me.chkMac.Text = "Mac"
        '
        'lblPrimaryLogin
        '
        Me.lblPrimaryLogin.Location = New System.Drawing.Point(8, 40)
        Me.lblPrimaryLogin.Name = "lblPrimaryLogin"
        Me.lblPrimaryLogin.Size = New System.Drawing.Size(128, 23)
        Me.lblPrimaryLogin.TabIndex = 5
        Me.lblPrimaryLogin.Text = "Primary login"
        Me.lblPrimaryLogin.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPrimaryFullName
        '
        Me.lblPrimaryFullName.Location = New System.Drawing.Point(8, 64)
        Me.lblPrimaryFullName.Name = "lblPrimaryFullName"
        Me.lblPrimaryFullName.Size = New System.Drawing.Size(128, 23)
        Me.lblPrimaryFullName.TabIndex = 6
        Me.lblPrimaryFullName.Text = "Primary full name"
        Me.lblPrimaryFullName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSecondaryLogin
        '
        Me.lblSecondaryLogin.Location = New System.Drawing.Point(8, 88)
        Me.lblSecondaryLogin.Name = "lblSecondaryLogin"
        Me.lblSecondaryLogin.Size = New System.Drawing.Size(128, 23)
        Me.lblSecondaryLogin.TabIndex = 7
        Me.lblSecondaryLogin.Text = "Secondary login"
        Me.lblSecondaryLogin.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSecondaryFullName
        '
        Me.lblSecondaryFullName.Location = New System.Drawing.Point(8, 112)
        Me.lblSecondaryFullName.Name = "lblSecondaryFullName"
        Me.lblSecondaryFullName.Size = New System.Drawing.Size(128, 23)
        Me.lblSecondaryFullName.TabIndex = 8
        Me.lblSecondaryFullName.Text = "Secondary full name"
        Me.lblSecondaryFullName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDepartment
        '
        Me.lblDepartment.Location = New System.Drawing.Point(8, 160)
        Me.lblDepartment.Name = "lblDepartment"
        Me.lblDepartment.Size = New System.Drawing.Size(128, 23)
        Me.lblDepartment.TabIndex = 9
        Me.lblDepartment.Text = "Department"
        Me.lblDepartment.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblProject
        '
        Me.lblProject.Location = New System.Drawing.Point(8, 136)
        Me.lblProject.Name = "lblProject"
        Me.lblProject.Size = New System.Drawing.Size(128, 23)
        Me.lblProject.TabIndex = 10
        Me.lblProject.Text = "Project"
        Me.lblProject.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblBuilding
        '
        Me.lblBuilding.Location = New System.Drawing.Point(8, 208)
        Me.lblBuilding.Name = "lblBuilding"
        Me.lblBuilding.Size = New System.Drawing.Size(128, 23)
        Me.lblBuilding.TabIndex = 11
        Me.lblBuilding.Text = "Building"
        Me.lblBuilding.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblRoom
        '
        Me.lblRoom.Location = New System.Drawing.Point(8, 184)
        Me.lblRoom.Name = "lblRoom"
        Me.lblRoom.Size = New System.Drawing.Size(128, 23)
        Me.lblRoom.TabIndex = 12
        Me.lblRoom.Text = "Room"
        Me.lblRoom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPrimaryLogin
        '
        Me.txtPrimaryLogin.Location = New System.Drawing.Point(144, 40)
        Me.txtPrimaryLogin.MaxLength = 60
        Me.txtPrimaryLogin.Name = "txtPrimaryLogin"
        Me.txtPrimaryLogin.Size = New System.Drawing.Size(160, 21)
        Me.txtPrimaryLogin.TabIndex = 13
        '
        'txtPrimaryFullName
        '
        Me.txtPrimaryFullName.Location = New System.Drawing.Point(144, 64)
        Me.txtPrimaryFullName.MaxLength = 60
        Me.txtPrimaryFullName.Name = "txtPrimaryFullName"
        Me.txtPrimaryFullName.Size = New System.Drawing.Size(160, 21)
        Me.txtPrimaryFullName.TabIndex = 14
        '
        'txtSecondaryLogin
        '
        Me.txtSecondaryLogin.Location = New System.Drawing.Point(144, 88)
        Me.txtSecondaryLogin.MaxLength = 60
        Me.txtSecondaryLogin.Name = "txtSecondaryLogin"
        Me.txtSecondaryLogin.Size = New System.Drawing.Size(160, 21)
        Me.txtSecondaryLogin.TabIndex = 15
        '
        'txtSecondaryFullName
        '
        Me.txtSecondaryFullName.Location = New System.Drawing.Point(144, 112)
        Me.txtSecondaryFullName.MaxLength = 60
        Me.txtSecondaryFullName.Name = "txtSecondaryFullName"
        Me.txtSecondaryFullName.Size = New System.Drawing.Size(160, 21)
        Me.txtSecondaryFullName.TabIndex = 16
        '
        'txtDepartment
        '
        Me.txtDepartment.Location = New System.Drawing.Point(144, 160)
        Me.txtDepartment.MaxLength = 60
        Me.txtDepartment.Name = "txtDepartment"
        Me.txtDepartment.Size = New System.Drawing.Size(160, 21)
        Me.txtDepartment.TabIndex = 17
        '
        'txtProject
        '
        Me.txtProject.Location = New System.Drawing.Point(144, 136)
        Me.txtProject.MaxLength = 60
        Me.txtProject.Name = "txtProject"
        Me.txtProject.Size = New System.Drawing.Size(160, 21)
        Me.txtProject.TabIndex = 18
        '
        'txtBuilding
        '
        Me.txtBuilding.Location = New System.Drawing.Point(144, 208)
        Me.txtBuilding.MaxLength = 60
        Me.txtBuilding.Name = "txtBuilding"
        Me.txtBuilding.Size = New System.Drawing.Size(160, 21)
        Me.txtBuilding.TabIndex = 19
        '
        'txtRoom
        '
        Me.txtRoom.Location = New System.Drawing.Point(144, 184)
        Me.txtRoom.MaxLength = 60
        Me.txtRoom.Name = "txtRoom"
        Me.txtRoom.Size = New System.Drawing.Size(160, 21)
        Me.txtRoom.TabIndex = 20
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(280, 240)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.TabIndex = 21
        Me.btnClose.Text = "Close"
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(360, 240)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.TabIndex = 22
        Me.btnHelp.Text = "Help"
        '
        'frmAddComputer
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(442, 272)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.txtRoom)
        Me.Controls.Add(Me.txtBuilding)
        Me.Controls.Add(Me.txtProject)
        Me.Controls.Add(Me.txtDepartment)
        Me.Controls.Add(Me.txtSecondaryFullName)
        Me.Controls.Add(Me.txtSecondaryLogin)
        Me.Controls.Add(Me.txtPrimaryFullName)
        Me.Controls.Add(Me.txtPrimaryLogin)
        Me.Controls.Add(Me.lblRoom)
        Me.Controls.Add(Me.lblBuilding)
        Me.Controls.Add(Me.lblProject)
        Me.Controls.Add(Me.lblDepartment)
        Me.Controls.Add(Me.lblSecondaryFullName)
        Me.Controls.Add(Me.lblSecondaryLogin)
        Me.Controls.Add(Me.lblPrimaryFullName)
        Me.Controls.Add(Me.lblPrimaryLogin)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtAssetID)
        Me.Controls.Add(Me.lblAssetID)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmAddComputer"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Add computer"
        CType(Me.txtAssetID, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.txtPrimaryLogin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPrimaryFullName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSecondaryLogin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSecondaryFullName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDepartment, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtProject, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBuilding, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtRoom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtAssetID As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtPrimaryLogin As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtSecondaryLogin As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtSecondaryFullName As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtDepartment As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtProject As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtBuilding As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtRoom As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents btnClose As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnOK As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnHelp As Infragistics.Win.Misc.UltraButton
    Friend WithEvents chkWindows As System.Windows.Forms.RadioButton
    Friend WithEvents chLinux As System.Windows.Forms.RadioButton
    Friend WithEvents chkMac As System.Windows.Forms.RadioButton
    Friend WithEvents lblAssetID As System.Windows.Forms.Label
    Friend WithEvents lblPrimaryLogin As System.Windows.Forms.Label
    Friend WithEvents lblSecondaryLogin As System.Windows.Forms.Label
    Friend WithEvents lblSecondaryFullName As System.Windows.Forms.Label
    Friend WithEvents lblDepartment As System.Windows.Forms.Label
    Friend WithEvents lblProject As System.Windows.Forms.Label
    Friend WithEvents lblBuilding As System.Windows.Forms.Label
    Friend WithEvents lblRoom As System.Windows.Forms.Label
    Friend WithEvents lblPrimaryFullName As System.Windows.Forms.Label
    Friend WithEvents txtPrimaryFullName As Infragistics.Win.UltraWinEditors.UltraTextEditor
End Class
