Option Strict Off
Option Explicit On

Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinEditors
Imports CommonRoutines.Constants

Partial Public Class frmAdvanced
    Inherits System.Windows.Forms.Form
#Region " Constants "
    ''' <summary>
    ''' Ends in a dot, so appending a member name produces a dotted qualified name, for example
    ''' "frmAdvanced." plus "Load" gives "frmAdvanced.Load".
    ''' </summary>
    Private Const cMyClass As String = "frmAdvanced."
    ''' <summary>
    ''' Limit for tracked file entries, kept as its own constant so it can change without touching
    ''' the capture limit below.
    ''' </summary>
    Private Const cMAXFILESTOTRACK As Integer = 8
    ''' <summary>
    ''' Limit for captured file entries; it equals the tracking limit today, but the two are
    ''' independent values.
    ''' </summary>
    Private Const cMAXFILESTOCAPTURE As Integer = 8
    Private Const cMaxColumnNum As Integer = 2
#End Region

#Region " Variables "
    ''' <summary>
    ''' Starts as Nothing rather than an empty table, so any reader must check for Nothing before
    ''' touching rows or columns.
    ''' </summary>
    Private m_dtQuestionnaireChanged As DataTable = Nothing
    ''' <summary>
    ''' Same Nothing starting state as the table above; the two are separate objects and never share
    ''' rows by default.
    ''' </summary>
    Private m_dtQuestionnaireDropDownChanged As DataTable = Nothing
    ''' <summary>
    ''' Defaults to False, so a full scan is off until something sets this flag.
    ''' </summary>
    Private m_FullFileScan As Boolean = False
    ''' <summary>
    ''' Starts at -1, which is outside every zero-based row index, so it cannot be mistaken for the
    ''' first row until a real index is stored.
    ''' </summary>
    Private m_TrackIndex As Integer = -1
    ''' <summary>
    ''' Has no initializer, so it is Nothing until assigned; code must create or receive the table
    ''' before it can add rows.
    ''' </summary>
    Private m_dtTrack As DataTable
    ''' <summary>
    ''' Uses the same -1 starting value as the track index, and the two indexes are independent, one
    ''' per grid.
    ''' </summary>
    Private m_CaptureIndex As Integer = -1
    Private m_dtCapture As DataTable
    ''' <summary>
    ''' Color is a structure, so assigning Nothing gives Color.Empty (IsEmpty is True), not a null
    ''' reference; a test against Nothing compares with that empty value.
    ''' </summary>
    Private m_MainGridColor As System.Drawing.Color = Nothing
    ''' <summary>
    ''' This page control and the controls declared after it are WithEvents, so methods in other
    ''' parts of the partial class can handle their events with Handles clauses.
    ''' </summary>
    Friend WithEvents UltraTabPageControl9 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents grpRemoteAuditRegistryKeys As System.Windows.Forms.GroupBox
    Friend WithEvents chkCollectRemoteAuditRegistryKeysData As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    ''' <summary>
    ''' A grid and its add and delete buttons are declared as a set; the check editor above sits
    ''' beside them in the same group of fields.
    ''' </summary>
    Friend WithEvents ugdRemoteAuditRegistryKeys As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents btnDeleteRemoteRegKey As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnAddRemoteRegKey As Infragistics.Win.Misc.UltraButton
    ''' <summary>
    ''' Also starts as Color.Empty, because Nothing on a structure yields its default value.
    ''' </summary>
    Private m_AltGridColor As System.Drawing.Color = Nothing
    ''' <summary>
    ''' A String field with no initializer, so it holds Nothing, not an empty string, until the
    ''' first assignment.
    ''' </summary>
    Private m_PreviousTabTag As String
    ' Publicly visible datatable because values need to be accessed from agent related module
    Public dtRegKeys As DataTable
#End Region

#Region " Windows Form Designer generated code"
    ''' <summary>
    ''' Runs MyBase.New first and then InitializeComponent; every WithEvents control field stays
    ''' Nothing until that second call, so setup that touches controls must come after it.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The flag is True only on an explicit Dispose call, so the component container is
        ' released on that path and left alone on the finalizer path.
        If disposing Then
            ' Guards the case where no container was ever assigned, so the call below cannot
            ' dereference Nothing.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Runs on both paths, whatever the flag, so the base form always releases its own
        ' resources.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Hosts the pages declared below; the ninth page control is declared with the remote registry
    ''' controls near the top.
    ''' </summary>
    Friend WithEvents UltraTabControl1 As Infragistics.Win.UltraWinTabControl.UltraTabControl
    ''' <summary>
    ''' Infragistics uses the shared controls page for controls that appear on every tab rather than
    ''' on one page.
    ''' </summary>
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl3 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl4 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl5 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl6 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl7 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl8 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    ''' <summary>
    ''' The Help, OK and Cancel buttons sit outside the tab pages, so they stay in reach whichever
    ''' tab is selected.
    ''' </summary>
    Friend WithEvents btnHelp As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnOK As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnCancel As Infragistics.Win.Misc.UltraButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblTrackSelected As System.Windows.Forms.Label
    Friend WithEvents lblTrackFiles As System.Windows.Forms.Label
    ''' <summary>
    ''' Holds text, so any count or path read from it arrives as a string and must be checked by the
    ''' code that reads it.
    ''' </summary>
    Friend WithEvents txtTrackFiles As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents btnTrackedRemove As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnTrackedAdd As Infragistics.Win.Misc.UltraButton
    ''' <summary>
    ''' The track and capture groups mirror each other: each has a grid, a text editor, add and
    ''' remove buttons and a selection label.
    ''' </summary>
    Friend WithEvents TrackGrid As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnCaptureAdd As Infragistics.Win.Misc.UltraButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblCaptureFiles As System.Windows.Forms.Label
    Friend WithEvents CaptureGrid As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents btnCaptureRemove As Infragistics.Win.Misc.UltraButton
    Friend WithEvents lblCaptureSelected As System.Windows.Forms.Label
    Friend WithEvents grpLocation As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' System.Windows.Forms radio buttons uncheck their siblings in the same parent automatically,
    ''' so only one of these three can be set when they share a container.
    ''' </summary>
    Friend WithEvents rbtnRoot As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnPath As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnLocation As System.Windows.Forms.RadioButton
    Friend WithEvents txtLocation As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtCaptureFiles As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents chkGenerateLog As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents txtLogFilePath As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents btnLoggingBrowse As Infragistics.Win.Misc.UltraButton
    ''' <summary>
    ''' Retry and timeout values are entered in text editors, not numeric editors, so they have to
    ''' be parsed and range-checked before any numeric use.
    ''' </summary>
    Friend WithEvents txtRetryAttempts As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtTimeout As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Forms a pair with the selected list below; the add, add-all, remove and remove-all buttons
    ''' move entries between the two ListBoxes.
    ''' </summary>
    Friend WithEvents lstFileExtAvail As System.Windows.Forms.ListBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtNewExt As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents lstFileExtSelected As System.Windows.Forms.ListBox
    Friend WithEvents btnAddNewExt As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnRemoveFileExt As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnRemoveAllExt As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnRemoveExt As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnAddAllExt As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnAddExt As Infragistics.Win.Misc.UltraButton
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents btnRemoveAllExcluded As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnRemoveExcluded As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnAddExcluded As Infragistics.Win.Misc.UltraButton
    ''' <summary>
    ''' Excluded paths are typed into the text editor and collected in this ListBox through the add
    ''' and remove buttons.
    ''' </summary>
    Friend WithEvents lstExcludedFiles As System.Windows.Forms.ListBox
    Friend WithEvents txtExcludedPathName As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox

#End Region

End Class
