Partial Class frmAgentBuilderWizard
    Inherits System.Windows.Forms.Form

    Friend WithEvents grdSelectedFields As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents grdPages As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents chkQuestionnaire As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents btnFieldDown As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnFieldUp As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnPageDown As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnPageUp As Infragistics.Win.Misc.UltraButton
End Class
