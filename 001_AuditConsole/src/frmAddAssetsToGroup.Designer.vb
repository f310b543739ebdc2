<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddAssetsToGroup
    Inherits AuditConsole.frmEasyBuilderWhere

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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim StatusPanelHelpText As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddAssetsToGroup))
        Me.UltraLabel1 = New Infragistics.Win.Misc.UltraLabel
        Me.StatusBar1.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusBar1
        '
        Me.StatusBar1.Controls.Add(Me.UltraLabel1)
        Me.StatusBar1.Location = New System.Drawing.Point(0, 197)
        Me.StatusBar1.MinimumSize = New System.Drawing.Size(0, 80)
        '
        'StatusPanelHelpText
        '
        Appearance13.TextTrimming = Infragistics.Win.TextTrimming.None
        Appearance13.TextVAlignAsString = "Top"
        StatusPanelHelpText.Appearance = Appearance13
        StatusPanelHelpText.Control = Me.UltraLabel1
        StatusPanelHelpText.Key = "ID_HelpText"
        StatusPanelHelpText.SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Spring
        StatusPanelHelpText.Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.Control
        Me.StatusBar1.Panels.AddRange(New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel() {StatusPanelHelpText})
        Me.StatusBar1.Size = New System.Drawing.Size(544, 80)
        '
        'UltraLabel1
        '
        Me.UltraLabel1.Location = New System.Drawing.Point(1, 3)
        Me.UltraLabel1.Name = "UltraLabel1"
        Me.UltraLabel1.Size = New System.Drawing.Size(542, 76)
        Me.UltraLabel1.TabIndex = 3
        Me.UltraLabel1.Text = "UltraLabel1"
        '
        'frmAddAssetsToGroup
        '
        Me.ClientSize = New System.Drawing.Size(544, 277)
        Me.Name = "frmAddAssetsToGroup"
        Me.Text = "Add assets to group"
        Me.StatusBar1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UltraLabel1 As Infragistics.Win.Misc.UltraLabel
End Class
