<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUpgradeDatabaseAdvisor
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.lblCurrentVersion = New System.Windows.Forms.Label
        Me.lblLatestVersion = New System.Windows.Forms.Label
        Me.ulblAdvicePara1 = New Infragistics.Win.Misc.UltraLabel()
        Me.ulblAdvicePara2 = New Infragistics.Win.Misc.UltraLabel()
        Me.ubtnClose = New Infragistics.Win.Misc.UltraButton()
        Me.ubtnIgnore = New Infragistics.Win.Misc.UltraButton()
        Me.ulblAdvicePara3 = New Infragistics.Win.Misc.UltraLabel()
        Me.ulblDatabasePath = New Infragistics.Win.Misc.UltraLabel()
        Me.ubtnUpgrade = New Infragistics.Win.Misc.UltraButton()
        Me.SuspendLayout()
        '
        'lblCurrentVersion
        '
        Me.lblCurrentVersion.AutoSize = True
        Me.lblCurrentVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrentVersion.Location = New System.Drawing.Point(12, 20)
        Me.lblCurrentVersion.Name = "lblCurrentVersion"
        Me.lblCurrentVersion.Size = New System.Drawing.Size(151, 16)
        Me.lblCurrentVersion.TabIndex = 0
        Me.lblCurrentVersion.Text = "Current Version: x.x.x"
        '
        'lblLatestVersion
        '
        Me.lblLatestVersion.AutoSize = True
        Me.lblLatestVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLatestVersion.Location = New System.Drawing.Point(218, 20)
        Me.lblLatestVersion.Name = "lblLatestVersion"
        Me.lblLatestVersion.Size = New System.Drawing.Size(144, 16)
        Me.lblLatestVersion.TabIndex = 1
        Me.lblLatestVersion.Text = "Latest Version: x.x.x"
        '
        'ulblAdvicePara1
        '
        Me.ulblAdvicePara1.Location = New System.Drawing.Point(15, 53)
        Me.ulblAdvicePara1.Name = "ulblAdvicePara1"
        Me.ulblAdvicePara1.Size = New System.Drawing.Size(347, 34)
        Me.ulblAdvicePara1.TabIndex = 2
        Me.ulblAdvicePara1.Text = "If you wish to take advantage of new galnoFen features you need to upgrade your " & _
            "database to the latest version."
        '
        'ulblAdvicePara2
        '
        Me.ulblAdvicePara2.Location = New System.Drawing.Point(15, 93)
        Me.ulblAdvicePara2.Name = "ulblAdvicePara2"
        Me.ulblAdvicePara2.Size = New System.Drawing.Size(360, 47)
        Me.ulblAdvicePara2.TabIndex = 3
        Me.ulblAdvicePara2.Text = "If you upgrade we strongly advise that you backup your database first.  Click ""Clo" & _
            "se galnoFen"" below to close galnoFen so that you can perform the backup. Th" & _
            "e current database is at;"
        '
        'ubtnClose
        '
        Me.ubtnClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ubtnClose.Location = New System.Drawing.Point(93, 261)
        Me.ubtnClose.Name = "ubtnClose"
        Me.ubtnClose.Size = New System.Drawing.Size(102, 23)
        Me.ubtnClose.TabIndex = 6
        Me.ubtnClose.Text = "Close galnoFen"
        '
        'ubtnIgnore
        '
        Me.ubtnIgnore.DialogResult = System.Windows.Forms.DialogResult.No
        Me.ubtnIgnore.Location = New System.Drawing.Point(287, 261)
        Me.ubtnIgnore.Name = "ubtnIgnore"
        Me.ubtnIgnore.Size = New System.Drawing.Size(75, 23)
        Me.ubtnIgnore.TabIndex = 8
        Me.ubtnIgnore.Text = "Ignore"
        '
        'ulblAdvicePara3
        '
        Me.ulblAdvicePara3.Location = New System.Drawing.Point(15, 207)
        Me.ulblAdvicePara3.Name = "ulblAdvicePara3"
        Me.ulblAdvicePara3.Size = New System.Drawing.Size(347, 31)
        Me.ulblAdvicePara3.TabIndex = 5
        Me.ulblAdvicePara3.Text = "If you have already backed up and wish to upgrade this database click ""Upgrade""."
        '
        'ulblDatabasePath
        '
        Appearance1.TextHAlignAsString = "Left"
        Appearance1.TextVAlignAsString = "Middle"
        Me.ulblDatabasePath.Appearance = Appearance1
        Me.ulblDatabasePath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ulblDatabasePath.Location = New System.Drawing.Point(15, 137)
        Me.ulblDatabasePath.Name = "ulblDatabasePath"
        Me.ulblDatabasePath.Size = New System.Drawing.Size(360, 55)
        Me.ulblDatabasePath.TabIndex = 4
        Me.ulblDatabasePath.Text = "Database Path"
        '
        'ubtnUpgrade
        '
        Me.ubtnUpgrade.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.ubtnUpgrade.Location = New System.Drawing.Point(201, 261)
        Me.ubtnUpgrade.Name = "ubtnUpgrade"
        Me.ubtnUpgrade.Size = New System.Drawing.Size(75, 23)
        Me.ubtnUpgrade.TabIndex = 7
        Me.ubtnUpgrade.Text = "Upgrade"
        '
        'frmUpgradeDatabaseAdvisor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ubtnClose
        Me.ClientSize = New System.Drawing.Size(380, 308)
        Me.Controls.Add(Me.ubtnUpgrade)
        Me.Controls.Add(Me.ulblDatabasePath)
        Me.Controls.Add(Me.ulblAdvicePara3)
        Me.Controls.Add(Me.ubtnIgnore)
        Me.Controls.Add(Me.ubtnClose)
        Me.Controls.Add(Me.ulblAdvicePara2)
        Me.Controls.Add(Me.ulblAdvicePara1)
        Me.Controls.Add(Me.lblLatestVersion)
        Me.Controls.Add(Me.lblCurrentVersion)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmUpgradeDatabaseAdvisor"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Upgrade Database Advisory"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblCurrentVersion As System.Windows.Forms.Label
    Friend WithEvents lblLatestVersion As System.Windows.Forms.Label
    Friend WithEvents ulblAdvicePara1 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulblAdvicePara2 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ubtnClose As Infragistics.Win.Misc.UltraButton
    Friend WithEvents ubtnIgnore As Infragistics.Win.Misc.UltraButton
    Friend WithEvents ulblAdvicePara3 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ulblDatabasePath As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ubtnUpgrade As Infragistics.Win.Misc.UltraButton

End Class
