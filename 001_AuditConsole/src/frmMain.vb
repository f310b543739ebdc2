Imports System.IO
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinToolbars
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Text.RegularExpressions
Imports System.Net.Mail
Imports System.ComponentModel
Imports System.Security.Permissions
Imports System.Runtime.InteropServices.ComTypes
Imports System.Media

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The value ends with a period, so joining a member name to it, as in cMyClass &amp; "Load",
    ''' gives the qualified text "frmMain.Load".
    ''' </summary>
    Private Const cMyClass As String = "frmMain."

    'left menu names
    Private Const cMyNetworkScan As String = "My network scan"

    'Standard Record names
    Private Const cComputerRecords As String = "Computer records"
    ''' <summary>
    ''' These are Const values, so the compiler puts the literal text in at each place that uses
    ''' one. Editing a value here changes every use, and nothing can change it while the program
    ''' runs.
    ''' </summary>
    Private Const cWin32ComputerRecords As String = "Windows PC"
    Private Const cMacComputerRecords As String = "Mac"
    Private Const cLinuxComputerRecords As String = "Linux"
    Private Const cSoftwareFileMatch As String = "Software - file match"
    Private Const cSoftwareRegistry As String = "Software - registry"
    Private Const cOperatingSystems As String = "Windows operating systems"
    Private Const cSoftwareLicenses As String = "Software licences"
    ''' <summary>
    ''' Every new form starts in RowEditMode.NoEdit, whatever mode an earlier instance was left in.
    ''' </summary>
    Private m_RowEdit As RowEditMode = RowEditMode.NoEdit
    ''' <summary>
    ''' A non-generic ArrayList stores its items as Object, so reading an entry back as a String
    ''' needs a cast or late binding.
    ''' </summary>
    Private m_CardViewRealNames As New ArrayList

    'left menu groups
    Private rMyNetworkScan As UltraTreeNode
    ''' <summary>
    ''' Like the other node fields in this group, this holds Nothing until code assigns a node, so
    ''' reading a property before that raises NullReferenceException.
    ''' </summary>
    Private rMyAssets As UltraTreeNode
    Private rMyReports As UltraTreeNode
    Private nNodeComp As UltraTreeNode
    Private nNodeEasyBuilder As UltraTreeNode
    Private nNodeDict As UltraTreeNode
    Private nNodeLic As UltraTreeNode
    Private nNodeGen As UltraTreeNode
    Private nNodeOS As UltraTreeNode
    Private rNodeWin32 As UltraTreeNode
    Private rNodeMac As UltraTreeNode
    Private rNodeLinux As UltraTreeNode
    Private nNodeStandard As UltraTreeNode
    Private nNodeMine As UltraTreeNode

    'menus
    Private assetPopup As PopupMenuTool
    ''' <summary>
    ''' These popup menu fields have no initializer, so each one stays Nothing until a menu object
    ''' is assigned to it.
    ''' </summary>
    Private dbPopup As PopupMenuTool
    Private compPopup As PopupMenuTool
    Private easyPopup As PopupMenuTool
    Private networkPopup As PopupMenuTool
    Private swdictPopup As PopupMenuTool
    Private fileMatchPopup As PopupMenuTool
    Private swLicensePopup As PopupMenuTool
    Private swAddLicensePopup As PopupMenuTool
    Private changeFieldLabelsPopup As PopupMenuTool
    Private myGroupsPopup As PopupMenuTool
    Private userGroupPopup As PopupMenuTool

    'menu flag
    Private m_RebuildStandardTree As Boolean = True
    Private m_RebuildMineTree As Boolean = True
    Private m_RebuildStandardMenu As Boolean = True
    Private m_RebuildMineMenu As Boolean = True

    'database
    Private m_db As New DBAccess
    Private m_MSAccessPath As String = ""
    ''' <summary>
    ''' This is a Public field, not a property, so any code that holds the form can read or
    ''' overwrite the path with no check. It starts as an empty string rather than Nothing.
    ''' </summary>
    Public CompactJetDBPath As String = ""

    'grid
    Private m_CurrentDS As DataSet
    ''' <summary>
    ''' Both names on this line share the DataTable type, and both start as Nothing.
    ''' </summary>
    Private m_Queries, m_Operations As DataTable
    Private m_InCardView As Boolean = False
    Private m_CurrentReport As String = ""

    'defaults
    Private m_InitalDBType As String = "JET"
    Private m_tmpXMLFile As String
    Private m_tmpHTMLFile As String

    'public External
    Private m_MainColor As Color = Nothing
    ''' <summary>
    ''' Assigning Nothing to a Color structure gives it its default value, Color.Empty, whose A, R,
    ''' G and B are all 0 and whose IsEmpty is True. The field never becomes a null reference.
    ''' </summary>
    Private m_AltColor As Color = Nothing

    'reports
    Private ReportReadyToPrint As Boolean
    Private CurrentAssetID As String = ""

    'passwords
    Private lastUserID As String = ""
    Private lastPassword As String = ""

    'tree
    Private m_IgnoreSelect As Boolean = False
    Private treeRefreshState As String = "TreeRefresh.1"
    Private m_TreeRefreshRequired As Boolean = False
    Private m_AssetNodeToSelectOnTreeRefresh As String
    Private m_NodeToSelectOnTreeRefresh As UltraTreeNode
    Private m_dtDBVersion As DataTable
    Private m_dtTreeAsset As DataTable
    Private m_dtTreeAssetMap As DataTable
    Private m_dtGridColumnMap As DataTable
    Private m_frmInventoryUpdate As frmInventoryUpdate
    Private m_frmResolveSoftware As frmResolveSoftware
    Private m_frmAuditAssets As frmAuditAssets
    Private m_frmEasyBuilder As frmEasyBuilder
    Private m_frmTableFieldMapper As frmTableFieldMapper
    Private m_RunOnIdle As Boolean = True
    Private m_CheckForUpdates As Boolean = True
    Private m_frmUpgradeDatabaseAdvisor As frmUpgradeDatabaseAdvisor
    Friend WithEvents AxWebBrowser1 As System.Windows.Forms.WebBrowser
    ''' <summary>
    ''' In Visual Basic, As New field initializers run just after MyBase.New and before the rest of
    ''' the constructor body. So this object and m_db already exist when the handler is added and
    ''' InitializeComponent runs.
    ''' </summary>
    Private m_IE As New WebBrowserSubClassing.IEHwd
    Private m_IEContextMenu As ContextMenu
    'CardView variables
    Private m_frmOpenDB_ServerName As String = ""
    Private m_frmOpenDB_DatabaseName As String = ""
    Private m_frmOpenDB_UserName As String = ""
    Private m_frmOpenDB_Password As String = ""
    Private m_dsNetworkScan As DataSet
    ''' <summary>
    ''' With no initializer this field holds Date.MinValue until a scan time is assigned.
    ''' </summary>
    Private m_NetworkScanTime As Date
    Private m_IgnoreHtmlViewChange As Boolean = False

    ''' <summary>
    ''' These are panels of the older StatusBar control. They stay Nothing until assigned, so code
    ''' must not touch them before that.
    ''' </summary>
    Private m_panelStatus As System.Windows.Forms.StatusBarPanel
    Private m_panelDBConn As System.Windows.Forms.StatusBarPanel
    Private m_panelTree As System.Windows.Forms.StatusBarPanel
    Private m_ShowAsMinimizeAtStartup As Boolean = False

    Private m_RegKeyToCollect As DataTable

    ' the window handle used by message hook
    Private m_hWnd As IntPtr

    Private m_TreeNodes As New ArrayList
    Private m_Searching As Boolean = False
    ''' <summary>
    ''' It starts at 0, the same default an Integer field gets without an initializer.
    ''' </summary>
    Private m_NodeIndex As Integer
    Private m_searchCriteria As String = ""
    ''' <summary>
    ''' With no initializer this is False when the form is built.
    ''' </summary>
    Private m_FormMainLoaded As Boolean

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' MyBase.New builds the Form base first. The field initializers run next, then the exception
    ''' handler is added and the designer controls are created, in that order.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' Application.ThreadException is a Shared event, so adding the handler keeps a reference
        ' to this form from the application. With a handler attached, exceptions that reach the
        ' Windows Forms message loop on this thread go to OnThreadException instead of the default
        ' error dialog.
        AddHandler System.Windows.Forms.Application.ThreadException, AddressOf OnThreadException
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
    End Sub
    ''' <summary>
    ''' When disposing is False, only MyBase.Dispose runs. The components container is released only
    ''' on an explicit Dispose call.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' This runs in both cases, so the Form base always releases its window handle and child
        ' controls.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents means any method with a Handles clause for this field is attached when an object
    ''' is assigned to the field, and detached from the object it held before.
    ''' </summary>
    Friend WithEvents UltraToolbarsManager1 As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Friend WithEvents Form1_Fill_Panel As System.Windows.Forms.Panel
    Friend WithEvents UltraDockManager1 As Infragistics.Win.UltraWinDock.UltraDockManager
    Friend WithEvents UltraExplorerBar1 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
    Friend WithEvents WindowDockingArea1 As Infragistics.Win.UltraWinDock.WindowDockingArea
    Friend WithEvents DockableWindow1 As Infragistics.Win.UltraWinDock.DockableWindow
    Friend WithEvents WindowDockingArea2 As Infragistics.Win.UltraWinDock.WindowDockingArea
    Friend WithEvents DockableWindow2 As Infragistics.Win.UltraWinDock.DockableWindow
    Friend WithEvents UltraGrid1 As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents UltraTree1 As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents _frmMain_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _frmMain_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _frmMain_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _frmMain_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _frmMainUnpinnedTabAreaLeft As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Friend WithEvents _frmMainUnpinnedTabAreaRight As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Friend WithEvents _frmMainUnpinnedTabAreaTop As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Friend WithEvents _frmMainUnpinnedTabAreaBottom As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Friend WithEvents _frmMainAutoHideControl As Infragistics.Win.UltraWinDock.AutoHideControl
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblContextMessage As System.Windows.Forms.Label
    Friend WithEvents ConsoleStatusBar As System.Windows.Forms.StatusBar

#End Region


End Class
