Option Strict Off
Option Explicit On

Imports WholeNumberProject.WholeNumber
Imports System.Data.SqlClient
Imports System.Collections.Generic

Partial Public Class frmAgentBuilderWizard
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' The class name followed by a period, so a member name appended to it reads as a qualified
    ''' name, for example frmAgentBuilderWizard.btnNext_Click.
    ''' </summary>
    Const cMyClass = "frmAgentBuilderWizard."

    ''' <summary>
    ''' Upper limit on questionnaire pages. Combined with the per-page limit below, a questionnaire
    ''' can hold at most 100 × 10 = 1000 fields.
    ''' </summary>
    Const cMaxQuestionnairePages As Integer = 100

    ''' <summary>
    ''' Created together with the form, so it refers to an Agent object from construction onward.
    ''' </summary>
    Dim m_agent As New Agent
    ''' <summary>
    ''' This declaration and the constructor leave it as Nothing. It is Public so that code outside
    ''' the form can assign the database access object.
    ''' </summary>
    Public db As DBAccess
    ''' <summary>
    ''' Calling New on the Color structure gives its default value, Color.Empty, so this and the
    ''' alternate colour hold no real colour until they are assigned.
    ''' </summary>
    Dim m_MainGridColor As New Drawing.Color
    Dim m_AltGridColor As New Drawing.Color
    ''' <summary>
    ''' In Visual Basic, a single As clause after a comma list gives every name that type, so both
    ''' variables are DataTables. Both are Nothing until they are assigned.
    ''' </summary>
    Dim m_dtQuestionnaire, m_dtQuestionnaireDropDown As DataTable
    ''' <summary>
    ''' Both variables are DataViews and start as Nothing. By name they pair with grdAvailableFields
    ''' and grdSelectedFields.
    ''' </summary>
    Dim m_dvAvailableFields, m_dvSelectedFields As DataView
    ''' <summary>
    ''' Table of questionnaire pages. It is Nothing until assigned, and m_dvPages is the matching
    ''' view.
    ''' </summary>
    Dim m_dtPages As DataTable
    Dim m_dvPages As DataView
    ''' <summary>
    ''' Starts as True rather than the Boolean default of False, so code that reads it before any
    ''' page action sees True.
    ''' </summary>
    Dim m_PageDeleted As Boolean = True

#Region " Windows Form Designer generated code "

    'This call is required by the Windows Form Designer.
    Public Sub New()
        ' Runs the base Form constructor before InitializeComponent. The form object must be fully
        ' initialized before the designer code creates child controls and adds them to it.
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The components container is released only when disposing is True. That is the case for
        ' an explicit Dispose call and not for finalization, where managed objects must not be
        ' touched.
        If disposing Then
            ' The designer leaves components as Nothing when no non-visual components were added,
            ' so this check avoids a NullReferenceException.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Always called, on both the disposing and finalizing paths, so that the base Form
        ' releases its own resources and window handle.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' A tab control with one shared-controls page and six page controls. Controls placed on the
    ''' shared page appear on every tab.
    ''' </summary>
    Friend WithEvents UltraTabControl1 As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    ''' <summary>
    ''' The Help, Cancel, Back, Next and Finish buttons are declared outside any tab page, which
    ''' suggests they serve all tabs.
    ''' </summary>
    Friend WithEvents btnHelp As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnCancel As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnBack As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnNext As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnFinish As Infragistics.Win.Misc.UltraButton
    Friend WithEvents UltraTabPageControl3 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl4 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl5 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl6 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    ''' <summary>
    ''' The toolbars manager works with the four dock areas that follow, one for each edge of the
    ''' form, where its toolbars can be docked.
    ''' </summary>
    Friend WithEvents UltraToolbarsManager1 As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Friend WithEvents _frmAgentBuilderWizard_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _frmAgentBuilderWizard_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _frmAgentBuilderWizard_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _frmAgentBuilderWizard_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents txtAuditTitle As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtAuditText As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents lblAuditText As System.Windows.Forms.Label
    Friend WithEvents lblAuditTitle As System.Windows.Forms.Label
    Friend WithEvents chkAuditMessage As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Windows Forms makes radio buttons in the same container mutually exclusive, so when these
    ''' two share a parent, only one scan type can be checked.
    ''' </summary>
    Friend WithEvents btnStandardFullFileScan As System.Windows.Forms.RadioButton
    Friend WithEvents btnStandard As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lnkLinux As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkMac As System.Windows.Forms.LinkLabel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnAdvanced As Infragistics.Win.Misc.UltraButton
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txtAgentFolder As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents btnAgentBrowse As Infragistics.Win.Misc.UltraButton
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbAuditDataLocation As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents lblAuditDataLocation As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents btnBrowse As Infragistics.Win.Misc.UltraButton
    ''' <summary>
    ''' The password and user name editors sit beside the audit data location text box and the
    ''' Browse button.
    ''' </summary>
    Friend WithEvents txtAuditPassword As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtAuditUserName As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtAuditDataLocation As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents fraAuditTrigger As System.Windows.Forms.GroupBox
    Friend WithEvents lblEndDate As System.Windows.Forms.Label
    ''' <summary>
    ''' End and start date editors for the audit trigger. By name they belong with
    ''' chkUseAuditTrigger and the fraAuditTrigger frame.
    ''' </summary>
    Friend WithEvents dtEndDate As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
    Friend WithEvents lblStartDate As System.Windows.Forms.Label
    Friend WithEvents dtStartDate As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
    Friend WithEvents chkUseAuditTrigger As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    ''' <summary>
    ''' The full-audit and standard-audit frames each hold their own set of Always, Once Only,
    ''' Daily, Weekly and Every N Days radios. Because the two sets sit in separate containers, each
    ''' frame keeps its own independent choice.
    ''' </summary>
    Friend WithEvents fraFullAudit As System.Windows.Forms.GroupBox
    Friend WithEvents rbtnFullWeekly As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnFullDaily As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnFullOnceOnly As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnFullAlways As System.Windows.Forms.RadioButton
    Friend WithEvents fraStdAudit As System.Windows.Forms.GroupBox
    Friend WithEvents rbtnStdWeekly As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnStdDaily As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnStdOnceOnly As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnStdAlways As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents btnSaveAgentProfile As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnLoadSavedProfile As Infragistics.Win.Misc.UltraButton
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    ''' <summary>
    ''' Numeric editors supply the day count for the Every N Days options, one for the standard
    ''' schedule and one for the full schedule.
    ''' </summary>
    Friend WithEvents txtStdEveryDays As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Friend WithEvents rbtnFullEveryNDays As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnStdEveryNDays As System.Windows.Forms.RadioButton
    Friend WithEvents txtFullEveryDays As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    ''' <summary>
    ''' The page buttons here and the up and down buttons further down act on grdPages.
    ''' </summary>
    Friend WithEvents btnAddPage As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnRemovePage As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnRenamePage As Infragistics.Win.Misc.UltraButton
    ''' <summary>
    ''' The add, add-all, remove, remove-all and properties buttons move fields between
    ''' grdAvailableFields and grdSelectedFields.
    ''' </summary>
    Friend WithEvents btnAddField As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnAddAllFields As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnRemoveField As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnFieldProperties As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnRemoveAllFields As Infragistics.Win.Misc.UltraButton
    Friend WithEvents grdAvailableFields As Infragistics.Win.UltraWinGrid.UltraGrid

#End Region

End Class
