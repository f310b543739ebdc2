Partial Class frmAdvanced
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents chkFilePath As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkCompanyName As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkFileSize As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkMagicNumber As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkFileVersion As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkInternalName As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkOriginalFileName As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkProductName As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkLastAccessTime As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkProductVersion As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkLanguageID As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkCodePage As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkLastWriteTime As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkCreateTime As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkEXEType As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkDescription As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkUseWMI As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chkUseNonWMI As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents chkSpecifyIniPath As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents txtIniFilePath As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents btnBrowseIniFilePath As Infragistics.Win.Misc.UltraButton
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents rbtnUseUniqueNum As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnUseNodeAddr As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents btnResetAgentConfig As System.Windows.Forms.Button
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents rbtnUseComputerName As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents chkActivateAssetIDReset As Infragistics.Win.UltraWinEditors.UltraCheckEditor
End Class
