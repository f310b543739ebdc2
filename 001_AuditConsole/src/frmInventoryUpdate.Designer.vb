<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInventoryUpdate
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

    Friend WithEvents btnUpdateLocations As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnAll As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnShow As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnRefreshScreen As Infragistics.Win.Misc.UltraButton
    Friend WithEvents chkDeleteFilesAfterImport As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkOverrideManualFields As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnHelp As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnClose As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnStopUpdate As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnStartUpdate As Infragistics.Win.Misc.UltraButton
    Friend WithEvents UltraGrid1 As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtTotalImported As System.Windows.Forms.TextBox
    Friend WithEvents txtTotalInError As System.Windows.Forms.TextBox
    Friend WithEvents txtMinutes As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents txtHours As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents txtDays As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents UltraStatusBar1 As Infragistics.Win.UltraWinStatusBar.UltraStatusBar
    Friend WithEvents btnAutoOnOff As Infragistics.Win.Misc.UltraButton
    Friend WithEvents UltraProgressBar1 As Infragistics.Win.UltraWinProgressBar.UltraProgressBar
    Friend WithEvents lblTop As System.Windows.Forms.Label
    Friend WithEvents grpOptions As System.Windows.Forms.GroupBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Appearance1 As Infragistics.Win.Appearance
        Dim SpinEditorButton1 As Infragistics.Win.UltraWinEditors.SpinEditorButton = New Infragistics.Win.UltraWinEditors.SpinEditorButton
        Dim SpinEditorButton2 As Infragistics.Win.UltraWinEditors.SpinEditorButton = New Infragistics.Win.UltraWinEditors.SpinEditorButton
        Dim SpinEditorButton3 As Infragistics.Win.UltraWinEditors.SpinEditorButton = New Infragistics.Win.UltraWinEditors.SpinEditorButton
        Appearance1 = New Infragistics.Win.Appearance
        Dim UltraStatusPanel9 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
        Dim UltraStatusPanel10 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
        Dim UltraStatusPanel1 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
        Dim UltraStatusPanel6 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
        Dim UltraStatusPanel7 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
        Dim UltraStatusPanel8 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
        Dim UltraStatusPanel16 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
        Dim UltraStatusPanel13 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
        Dim UltraStatusPanel14 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
        Dim UltraStatusPanel15 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
        UltraStatusPanel10 = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
        Me.btnAutoOnOff = New Infragistics.Win.Misc.UltraButton
        Me.txtDays = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.txtHours = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.txtMinutes = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.UltraProgressBar1 = New Infragistics.Win.UltraWinProgressBar.UltraProgressBar
        Me.lblTop = New System.Windows.Forms.Label
        Me.btnUpdateLocations = New Infragistics.Win.Misc.UltraButton
        Me.btnAll = New Infragistics.Win.Misc.UltraButton
        Me.btnShow = New Infragistics.Win.Misc.UltraButton
        Me.btnRefreshScreen = New Infragistics.Win.Misc.UltraButton
        Me.grpOptions = New System.Windows.Forms.GroupBox
        Me.chkOverrideManualFields = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.chkDeleteFilesAfterImport = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.btnStartUpdate = New Infragistics.Win.Misc.UltraButton
        Me.btnStopUpdate = New Infragistics.Win.Misc.UltraButton
        Me.btnClose = New Infragistics.Win.Misc.UltraButton
        Me.btnHelp = New Infragistics.Win.Misc.UltraButton
        Me.UltraGrid1 = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtTotalImported = New System.Windows.Forms.TextBox
        Me.txtTotalInError = New System.Windows.Forms.TextBox
        Me.UltraStatusBar1 = New Infragistics.Win.UltraWinStatusBar.UltraStatusBar
        CType(Me.txtDays, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtHours, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMinutes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpOptions.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.UltraGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraStatusBar1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnAutoOnOff
        '
        Me.btnAutoOnOff.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAutoOnOff.Location = New System.Drawing.Point(1, 3)
        Me.btnAutoOnOff.Name = "btnAutoOnOff"
        Me.btnAutoOnOff.Size = New System.Drawing.Size(98, 20)
        Me.btnAutoOnOff.TabIndex = 39
        Me.btnAutoOnOff.Text = "AUTO-OFF"
        '
        'txtDays
        '
        Me.txtDays.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtDays.ButtonsRight.Add(SpinEditorButton1)
        Me.txtDays.Enabled = False
        Me.txtDays.Location = New System.Drawing.Point(103, 3)
        Me.txtDays.MaskInput = "nn"
        Me.txtDays.MaxValue = 99
        Me.txtDays.MinValue = 0
        Me.txtDays.Name = "txtDays"
        Me.txtDays.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.txtDays.Size = New System.Drawing.Size(48, 21)
        Me.txtDays.TabIndex = 35
        '
        'txtHours
        '
        Me.txtHours.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtHours.ButtonsRight.Add(SpinEditorButton2)
        Me.txtHours.Enabled = False
        Me.txtHours.Location = New System.Drawing.Point(182, 3)
        Me.txtHours.MaskInput = "nn"
        Me.txtHours.MaxValue = 23
        Me.txtHours.MinValue = 0
        Me.txtHours.Name = "txtHours"
        Me.txtHours.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.txtHours.Size = New System.Drawing.Size(48, 21)
        Me.txtHours.TabIndex = 36
        '
        'txtMinutes
        '
        Me.txtMinutes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtMinutes.ButtonsRight.Add(SpinEditorButton3)
        Me.txtMinutes.Enabled = False
        Me.txtMinutes.Location = New System.Drawing.Point(261, 3)
        Me.txtMinutes.MaskInput = "nn"
        Me.txtMinutes.MaxValue = 59
        Me.txtMinutes.MinValue = 0
        Me.txtMinutes.Name = "txtMinutes"
        Me.txtMinutes.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.txtMinutes.Size = New System.Drawing.Size(48, 21)
        Me.txtMinutes.TabIndex = 37
        '
        'UltraProgressBar1
        '
        Me.UltraProgressBar1.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.UltraProgressBar1.Location = New System.Drawing.Point(429, 3)
        Me.UltraProgressBar1.Name = "UltraProgressBar1"
        Me.UltraProgressBar1.Size = New System.Drawing.Size(98, 20)
        Me.UltraProgressBar1.Style = Infragistics.Win.UltraWinProgressBar.ProgressBarStyle.Segmented
        Me.UltraProgressBar1.TabIndex = 39
        Me.UltraProgressBar1.Text = "[Formatted]"
        Me.UltraProgressBar1.TextVisible = False
        '
        'lblTop
        '
        Me.lblTop.Location = New System.Drawing.Point(184, 8)
        Me.lblTop.Name = "lblTop"
        Me.lblTop.Size = New System.Drawing.Size(264, 23)
        Me.lblTop.TabIndex = 2
        Me.lblTop.Text = "or click any file to see how many records it holds"
        '
        'btnUpdateLocations
        '
        Me.btnUpdateLocations.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUpdateLocations.Location = New System.Drawing.Point(574, 16)
        Me.btnUpdateLocations.Name = "btnUpdateLocations"
        Me.btnUpdateLocations.Size = New System.Drawing.Size(120, 23)
        Me.btnUpdateLocations.TabIndex = 4
        Me.btnUpdateLocations.Text = "Import locations"
        '
        'btnAll
        '
        Me.btnAll.Location = New System.Drawing.Point(16, 8)
        Me.btnAll.Name = "btnAll"
        Me.btnAll.TabIndex = 5
        Me.btnAll.Text = "All"
        '
        'btnShow
        '
        Me.btnShow.Location = New System.Drawing.Point(96, 8)
        Me.btnShow.Name = "btnShow"
        Me.btnShow.TabIndex = 6
        Me.btnShow.Text = "Show"
        '
        'btnRefreshScreen
        '
        Me.btnRefreshScreen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRefreshScreen.Location = New System.Drawing.Point(574, 48)
        Me.btnRefreshScreen.Name = "btnRefreshScreen"
        Me.btnRefreshScreen.Size = New System.Drawing.Size(120, 23)
        Me.btnRefreshScreen.TabIndex = 7
        Me.btnRefreshScreen.Text = "Refresh screen"
        '
        'grpOptions
        '
        Me.grpOptions.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpOptions.Controls.Add(Me.chkOverrideManualFields)
        Me.grpOptions.Controls.Add(Me.chkDeleteFilesAfterImport)
        Me.grpOptions.Location = New System.Drawing.Point(548, 80)
        Me.grpOptions.Name = "grpOptions"
        Me.grpOptions.Size = New System.Drawing.Size(160, 80)
        Me.grpOptions.TabIndex = 8
        Me.grpOptions.TabStop = False
        Me.grpOptions.Text = "Options"
        '
        'chkOverrideManualFields
        '
        Me.chkOverrideManualFields.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkOverrideManualFields.Location = New System.Drawing.Point(8, 48)
        Me.chkOverrideManualFields.Name = "chkOverrideManualFields"
        Me.chkOverrideManualFields.Size = New System.Drawing.Size(144, 20)
        Me.chkOverrideManualFields.TabIndex = 2
        Me.chkOverrideManualFields.Text = "Override manual fields"
        '
        'chkDeleteFilesAfterImport
        '
        Me.chkDeleteFilesAfterImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkDeleteFilesAfterImport.Location = New System.Drawing.Point(8, 24)
        Me.chkDeleteFilesAfterImport.Name = "chkDeleteFilesAfterImport"
        Me.chkDeleteFilesAfterImport.Size = New System.Drawing.Size(144, 20)
        Me.chkDeleteFilesAfterImport.TabIndex = 1
        Me.chkDeleteFilesAfterImport.Text = "Delete files after import"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.btnStartUpdate)
        Me.GroupBox2.Controls.Add(Me.btnStopUpdate)
        Me.GroupBox2.Controls.Add(Me.btnClose)
        Me.GroupBox2.Controls.Add(Me.btnHelp)
        Me.GroupBox2.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.GroupBox2.Location = New System.Drawing.Point(347, 308)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(360, 48)
        Me.GroupBox2.TabIndex = 11
        Me.GroupBox2.TabStop = False
        '
        'btnStartUpdate
        '
        Me.btnStartUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnStartUpdate.Enabled = False
        Me.btnStartUpdate.Location = New System.Drawing.Point(8, 16)
        Me.btnStartUpdate.Name = "btnStartUpdate"
        Me.btnStartUpdate.ShowOutline = False
        Me.btnStartUpdate.Size = New System.Drawing.Size(80, 23)
        Me.btnStartUpdate.TabIndex = 3
        Me.btnStartUpdate.Text = "Start import"
        '
        'btnStopUpdate
        '
        Me.btnStopUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnStopUpdate.Enabled = False
        Me.btnStopUpdate.Location = New System.Drawing.Point(96, 16)
        Me.btnStopUpdate.Name = "btnStopUpdate"
        Me.btnStopUpdate.Size = New System.Drawing.Size(80, 23)
        Me.btnStopUpdate.TabIndex = 2
        Me.btnStopUpdate.Text = "Stop import"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(184, 16)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(80, 23)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "Hide / Close"
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.Location = New System.Drawing.Point(272, 16)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(80, 23)
        Me.btnHelp.TabIndex = 0
        Me.btnHelp.Text = "Help"
        '
        'UltraGrid1
        '
        Me.UltraGrid1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UltraGrid1.Cursor = System.Windows.Forms.Cursors.Default
        Appearance1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance1.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.UltraGrid1.DisplayLayout.Override.CellAppearance = Appearance1
        Me.UltraGrid1.Location = New System.Drawing.Point(8, 40)
        Me.UltraGrid1.Name = "UltraGrid1"
        Me.UltraGrid1.Size = New System.Drawing.Size(534, 268)
        Me.UltraGrid1.TabIndex = 12
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(24, 324)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 23)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "TOTAL"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtTotalImported
        '
        Me.txtTotalImported.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtTotalImported.Location = New System.Drawing.Point(88, 324)
        Me.txtTotalImported.Name = "txtTotalImported"
        Me.txtTotalImported.ReadOnly = True
        Me.txtTotalImported.Size = New System.Drawing.Size(40, 20)
        Me.txtTotalImported.TabIndex = 15
        Me.txtTotalImported.Text = "0"
        Me.txtTotalImported.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtTotalInError
        '
        Me.txtTotalInError.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtTotalInError.Location = New System.Drawing.Point(136, 324)
        Me.txtTotalInError.Name = "txtTotalInError"
        Me.txtTotalInError.ReadOnly = True
        Me.txtTotalInError.Size = New System.Drawing.Size(40, 20)
        Me.txtTotalInError.TabIndex = 16
        Me.txtTotalInError.Text = "0"
        Me.txtTotalInError.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'UltraStatusBar1
        '
        Me.UltraStatusBar1.Controls.Add(Me.btnAutoOnOff)
        Me.UltraStatusBar1.Controls.Add(Me.txtDays)
        Me.UltraStatusBar1.Controls.Add(Me.txtHours)
        Me.UltraStatusBar1.Controls.Add(Me.txtMinutes)
        Me.UltraStatusBar1.Controls.Add(Me.UltraProgressBar1)
        Me.UltraStatusBar1.Location = New System.Drawing.Point(0, 362)
        Me.UltraStatusBar1.Name = "UltraStatusBar1"
        UltraStatusPanel9.Control = Me.btnAutoOnOff
        UltraStatusPanel9.SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Fixed
        UltraStatusPanel9.Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.Control
        UltraStatusPanel9.Text = "AUTO-OFF"
        UltraStatusPanel1.Control = Me.txtDays
        UltraStatusPanel1.Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.Control
        UltraStatusPanel1.ToolTipText = "Number of days before checking to import audit data"
        UltraStatusPanel1.Width = 50
        UltraStatusPanel6.BorderStyle = Infragistics.Win.UIElementBorderStyle.Inset
        UltraStatusPanel6.SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Fixed
        UltraStatusPanel6.Text = "DD"
        UltraStatusPanel7.Control = Me.txtHours
        UltraStatusPanel7.Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.Control
        UltraStatusPanel7.ToolTipText = "Number of hours before checking to import audit data"
        UltraStatusPanel7.Width = 50
        UltraStatusPanel8.BorderStyle = Infragistics.Win.UIElementBorderStyle.Inset
        UltraStatusPanel8.SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Fixed
        UltraStatusPanel8.Text = "HH"
        UltraStatusPanel16.Control = Me.txtMinutes
        UltraStatusPanel16.Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.Control
        UltraStatusPanel16.ToolTipText = "Number of minutes before checking to import audit data"
        UltraStatusPanel16.Width = 50
        UltraStatusPanel13.BorderStyle = Infragistics.Win.UIElementBorderStyle.Inset
        UltraStatusPanel13.SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Fixed
        UltraStatusPanel13.Text = "MM"
        UltraStatusPanel14.Key = "ProgressText"
        UltraStatusPanel14.SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Fixed
        UltraStatusPanel14.Text = "Import progress"
        UltraStatusPanel15.Control = Me.UltraProgressBar1
        UltraStatusPanel15.SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Fixed
        UltraStatusPanel15.Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.Control
        UltraStatusPanel10.Key = "Status"
        UltraStatusPanel10.SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Spring
        Me.UltraStatusBar1.Panels.AddRange(New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel() {UltraStatusPanel9, UltraStatusPanel1, UltraStatusPanel6, UltraStatusPanel7, UltraStatusPanel8, UltraStatusPanel16, UltraStatusPanel13, UltraStatusPanel14, UltraStatusPanel15, UltraStatusPanel10})
        Me.UltraStatusBar1.Size = New System.Drawing.Size(712, 24)
        Me.UltraStatusBar1.TabIndex = 38
        '
        'frmInventoryUpdate
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(712, 386)
        Me.Controls.Add(Me.UltraStatusBar1)
        Me.Controls.Add(Me.txtTotalInError)
        Me.Controls.Add(Me.txtTotalImported)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.UltraGrid1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.grpOptions)
        Me.Controls.Add(Me.btnRefreshScreen)
        Me.Controls.Add(Me.btnShow)
        Me.Controls.Add(Me.btnAll)
        Me.Controls.Add(Me.btnUpdateLocations)
        Me.Controls.Add(Me.lblTop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(720, 350)
        Me.Name = "frmInventoryUpdate"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Import audit data"
        CType(Me.txtDays, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtHours, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMinutes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpOptions.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.UltraGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraStatusBar1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
