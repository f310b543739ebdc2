Imports System.IO
Imports System.Data.OleDb
Imports System.configuration.ConfigurationSettings
Imports Infragistics.Win.UltraWinStatusBar
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win.UltraWinToolbars
Imports System.Reflection
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.Security.Cryptography
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports CommonRoutines

Partial Public Class frmMain

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Prepares the main console window when the form first loads, doing the steps in a fixed order
    ''' inside one outer Try. It sizes the window from the saved settings, records the window
    ''' handle, picks temporary XML and HTML file paths and builds the asset and report tree. It
    ''' then creates the status bar panels, connects to the database and registers the context popup
    ''' menus with the toolbar manager. Next it creates the helper forms, which share the main
    ''' form's handle, grid colours and database object, and reloads the cached network scan into
    ''' the tree. Last it starts watchers on the two query folders, restores the saved dock and
    ''' toolbar layouts, hooks idle and clock-change events and closes the splash screen.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The flag is cleared at the start and is not set back to True anywhere in this
            ' method.
            m_FormMainLoaded = False                                                                                        '#A28
            Trace.WriteLine("frmMain.frmMain_Load Current Font '" & Font.Name & "' Size " & Font.Size)
            Trace.WriteLine("frmMain.frmMain_Load Window size " & Me.Left & " " & Me.Top & " " & Me.Width & " " & Me.Height)

            Trace.WriteLine("frmMain.frmMain_Load XPos " & UserSettings.Console_XPos)
            Trace.WriteLine("frmMain.frmMain_Load YPos " & UserSettings.Console_YPos)
            Trace.WriteLine("frmMain.frmMain_Load Height " & UserSettings.Console_Height)
            Trace.WriteLine("frmMain.frmMain_Load Width " & UserSettings.Console_Width)
            UltraTree1.AllowDrop = True
            ' Only the saved height and width are applied; the saved X and Y positions are traced
            ' above but not used here.
            Height = UserSettings.Console_Height
            Width = UserSettings.Console_Width
            Trace.WriteLine("frmMain.frmMain_Load Window size " & Me.Left & " " & Me.Top & " " & Me.Width & " " & Me.Height)
            SetLicenceDetails()

            Text = DefaultReportHeader
            ' Reading Handle makes Windows Forms create the window handle now, so the helper forms
            ' created below can be given a real handle.
            m_hWnd = Me.Handle
            ConsoleWindow_hWnd = Me
            ReportReadyToPrint = False                                                                              '#81CC
            ClearAssertSummaryCache(UserSettings.UserBase & UserSettings.AssetSummaryCache)

            ' GetTempFileName creates an empty .tmp file, which is deleted at once; ChangeExtension
            ' only changes the name, so the .xml path names a file that does not exist yet.
            Dim tmpFile As String = Path.GetTempFileName
            File.Delete(tmpFile)
            m_tmpXMLFile = Path.ChangeExtension(tmpFile, ".xml")
            Trace.WriteLine("frmMain.frmMain_Load XML -> '" & m_tmpXMLFile & "'")

            tmpFile = Path.GetTempFileName
            File.Delete(tmpFile)
            m_tmpHTMLFile = Path.ChangeExtension(tmpFile, ".html")
            Trace.WriteLine("frmMain.frmMain_Load HTML -> '" & m_tmpHTMLFile & "'")

            LoadColorScheme()

            ' The node Tag strings, all starting with "M", are what tell node kinds apart. "My
            ' reports" is added under "My assets" even though its key is "R3", so the tree has
            ' only two roots: the network scan and My assets.
            rMyNetworkScan = UltraTree1.Nodes.Add("R1", cMyNetworkScan)
            rMyNetworkScan.Tag = "MLocalNetwork"
            rMyAssets = UltraTree1.Nodes.Add("R2", "My assets (all)")
            rMyAssets.Tag = "MMyAssets"
            nNodeComp = rMyAssets.Nodes.Add("1", cComputerRecords)
            nNodeComp.Tag = "MComputerRecords"

            nNodeOS = rMyAssets.Nodes.Add("OperatingSystems", cOperatingSystems)
            nNodeOS.Tag = "MOperatingSystems"

            nNodeLic = rMyAssets.Nodes.Add("4", "Software license records")
            nNodeLic.Tag = "MSoftwareLicenseRecords"
            nNodeDict = rMyAssets.Nodes.Add("3", "Software dictionary records")
            nNodeDict.Tag = "MSoftwareDictionaryRecords"

            nNodeGen = rMyAssets.Nodes.Add("5", "General equipment records")
            nNodeGen.Tag = "MGeneralEquipmentRecords"

            rMyReports = rMyAssets.Nodes.Add("R3", "My reports")
            rMyReports.Tag = "MMyReports"
            nNodeEasyBuilder = rMyReports.Nodes.Add("2", "Easy builder")
            nNodeEasyBuilder.Tag = "MEasyBuilderQuery"

            nNodeStandard = rMyReports.Nodes.Add("MSQLStandard", "Standard")
            nNodeStandard.Tag = "MSQLStandard"

            nNodeMine = rMyReports.Nodes.Add("MSQLMine", "Mine")
            nNodeMine.Tag = "MSQLMine"

            ' The Win32, Mac and Linux record nodes hang under the computer records node, with
            ' keys "1.0", "1.1" and "1.2" under its key "1".
            rNodeWin32 = nNodeComp.Nodes.Add("1.0", cWin32ComputerRecords)
            rNodeWin32.Tag = "MWin32ComputerRecords"

            rNodeMac = nNodeComp.Nodes.Add("1.1", cMacComputerRecords)
            rNodeMac.Tag = "MMacComputerRecords"

            rNodeLinux = nNodeComp.Nodes.Add("1.2", cLinuxComputerRecords)
            rNodeLinux.Tag = "MLinuxComputerRecords"

            ' These are three separate panels: a status text panel that springs to fill the spare
            ' width, a database panel sized to its text, and a centred refresh-tree indicator with
            ' MinWidth 0.
            m_panelStatus = New StatusBarPanel
            m_panelDBConn = New StatusBarPanel
            m_panelTree = New StatusBarPanel
            m_panelStatus.BorderStyle = StatusBarPanelBorderStyle.Sunken
            m_panelStatus.Text = "Ready..."
            m_panelStatus.AutoSize = StatusBarPanelAutoSize.Spring
            m_panelDBConn.BorderStyle = StatusBarPanelBorderStyle.Raised
            m_panelDBConn.AutoSize = StatusBarPanelAutoSize.Contents

            Dim MyAssembly As Reflection.Assembly = Me.GetType.Module.Assembly
            m_panelTree.BorderStyle = StatusBarPanelBorderStyle.Sunken
            ' The resource name carries the "AuditConsole." namespace prefix. If it does not
            ' match, the stream is Nothing, the Icon constructor throws, and the outer Catch skips
            ' everything after this point.
            m_panelTree.Icon = New Icon(MyAssembly.GetManifestResourceStream("AuditConsole.RefreshTree.ico"))
            m_panelTree.ToolTipText = "Tree needs refreshing"
            m_panelTree.AutoSize = StatusBarPanelAutoSize.Contents
            m_panelTree.Alignment = HorizontalAlignment.Center
            m_panelTree.MinWidth = 0

            UpdateStatusBase(False)
            Trace.WriteLine("frmMain.frmMain_Load DB")
            ' The connection string must be set before UpdateDBConnection and before m_db is
            ' handed to the helper forms below, since they all share this one object.
            m_db.ConnectionString = UserSettings.DataBaseConnection
            UpdateDBConnection()
            EnableMenus(True)

            ' Each popup is added to the toolbar manager's Tools collection before any tools are
            ' added to it. Each tool is looked up by key in the manager, so a missing key throws
            ' into the outer Catch.
            assetPopup = New PopupMenuTool("AssetPopup")
            assetPopup.SharedProps.Caption = "Asset menu"
            assetPopup.AllowTearaway = False
            UltraToolbarsManager1.Tools.Add(assetPopup)
            ' ID_Audit is also placed in the database popup below, and ID_AddSoftwareLicense
            ' appears in two popups. Every instance of a tool uses the same SharedProps, so a
            ' visibility or enabled change shows in all the menus that hold it.
            assetPopup.Tools.Add(UltraToolbarsManager1.Tools("ID_Audit"))

            dbPopup = New PopupMenuTool("DBPopup")
            dbPopup.SharedProps.Caption = "Asset menu"
            dbPopup.AllowTearaway = False
            UltraToolbarsManager1.Tools.Add(dbPopup)
            dbPopup.Tools.Add(UltraToolbarsManager1.Tools("ID_Audit"))
            dbPopup.Tools.Add(UltraToolbarsManager1.Tools("ID_AssignToGroup"))
            dbPopup.Tools.Add(UltraToolbarsManager1.Tools("ID_AssetDelete"))
            dbPopup.Tools.Add(UltraToolbarsManager1.Tools("ID_DeleteFromGroupOnly"))
            dbPopup.Tools.Add(UltraToolbarsManager1.Tools("ID_DeleteFromAllGroupsDatabase"))
            dbPopup.Tools.Add(UltraToolbarsManager1.Tools("ID_Print"))

            compPopup = New PopupMenuTool("CompPopup")
            compPopup.SharedProps.Caption = "Asset menu"
            compPopup.AllowTearaway = False
            UltraToolbarsManager1.Tools.Add(compPopup)
            compPopup.Tools.Add(UltraToolbarsManager1.Tools("ID_DeleteAllAssets"))

            easyPopup = New PopupMenuTool("EasyQueryPopup")
            easyPopup.SharedProps.Caption = "Easy query"
            easyPopup.AllowTearaway = False
            UltraToolbarsManager1.Tools.Add(easyPopup)
            easyPopup.Tools.Add(UltraToolbarsManager1.Tools("ID_EasyBuilder"))
            easyPopup.Tools.Add(UltraToolbarsManager1.Tools("ID_SQLBuilder"))

            networkPopup = New PopupMenuTool("NetworkQueryPopup")
            networkPopup.SharedProps.Caption = "Local network"
            networkPopup.AllowTearaway = False
            UltraToolbarsManager1.Tools.Add(networkPopup)
            networkPopup.Tools.Add(UltraToolbarsManager1.Tools("ID_ScanNetwork"))
            networkPopup.Tools.Add(UltraToolbarsManager1.Tools("ID_AuditNetworkAssets"))
            networkPopup.Tools.Add(UltraToolbarsManager1.Tools("ID_AuditViaIpAddress"))
            networkPopup.Tools.Add(UltraToolbarsManager1.Tools("ID_RemoteAuditOptions"))

            swdictPopup = New PopupMenuTool("SWDictPopup")
            swdictPopup.SharedProps.Caption = "Software dictionary menu"
            swdictPopup.AllowTearaway = False
            UltraToolbarsManager1.Tools.Add(swdictPopup)
            swdictPopup.Tools.Add(UltraToolbarsManager1.Tools("ID_DeleteIdentifyingAID"))
            swdictPopup.Tools.Add(UltraToolbarsManager1.Tools("ID_AddSoftwareLicense"))

            fileMatchPopup = New PopupMenuTool("FileMatchPopup")
            fileMatchPopup.SharedProps.Caption = "File match menu"
            fileMatchPopup.AllowTearaway = False
            UltraToolbarsManager1.Tools.Add(fileMatchPopup)
            fileMatchPopup.Tools.Add(UltraToolbarsManager1.Tools("ID_RefreshDictionary"))
            fileMatchPopup.Tools.Add(UltraToolbarsManager1.Tools("ID_ResolveSoftware"))


            swLicensePopup = New PopupMenuTool("SWLicensePopup")
            swLicensePopup.SharedProps.Caption = "Software license menu"
            swLicensePopup.AllowTearaway = False
            UltraToolbarsManager1.Tools.Add(swLicensePopup)
            swLicensePopup.Tools.Add(UltraToolbarsManager1.Tools("ID_ModifySoftwareLicense"))
            swLicensePopup.Tools.Add(UltraToolbarsManager1.Tools("ID_DeleteSoftwareLicense"))

            swAddLicensePopup = New PopupMenuTool("AddSWLicensePopup")
            swAddLicensePopup.SharedProps.Caption = "Software license menu"
            swAddLicensePopup.AllowTearaway = False
            UltraToolbarsManager1.Tools.Add(swAddLicensePopup)
            swAddLicensePopup.Tools.Add(UltraToolbarsManager1.Tools("ID_AddSoftwareLicense"))

            changeFieldLabelsPopup = New PopupMenuTool("ChangeFieldLabels")
            changeFieldLabelsPopup.SharedProps.Caption = "Field labels"
            changeFieldLabelsPopup.AllowTearaway = False
            UltraToolbarsManager1.Tools.Add(changeFieldLabelsPopup)
            changeFieldLabelsPopup.Tools.Add(UltraToolbarsManager1.Tools("ID_ChangeFieldLabels"))

            myGroupsPopup = New PopupMenuTool("MyGroups")
            myGroupsPopup.SharedProps.Caption = "My groups"
            myGroupsPopup.AllowTearaway = False
            UltraToolbarsManager1.Tools.Add(myGroupsPopup)
            myGroupsPopup.Tools.Add(UltraToolbarsManager1.Tools("ID_CreateNewGroup"))

            userGroupPopup = New PopupMenuTool("UserGroup")
            userGroupPopup.SharedProps.Caption = "User group"
            userGroupPopup.AllowTearaway = False
            UltraToolbarsManager1.Tools.Add(userGroupPopup)
            userGroupPopup.Tools.Add(UltraToolbarsManager1.Tools("ID_AuditGroup"))
            userGroupPopup.Tools.Add(UltraToolbarsManager1.Tools("ID_Rename"))
            userGroupPopup.Tools.Add(UltraToolbarsManager1.Tools("ID_DeleteGroup"))
            userGroupPopup.Tools.Add(UltraToolbarsManager1.Tools("ID_AddAssetsToGroup"))
            ' The colour scheme was loaded earlier, so m_MainColor and m_AltColor are set by the
            ' time they are passed to the helper forms below.
            SetDefaultBackGround()

            ' The helper forms are created once here and kept in fields, so later code reuses
            ' these same instances.
            m_frmInventoryUpdate = New frmInventoryUpdate
            m_frmInventoryUpdate.Main_hWnd = m_hWnd
            m_frmInventoryUpdate.MainGridColor = m_MainColor
            m_frmInventoryUpdate.AltGridColor = m_AltColor

            m_frmAuditAssets = New frmAuditAssets
            m_frmAuditAssets.Main_hWnd = m_hWnd
            m_frmAuditAssets.MainGridColor = m_MainColor
            m_frmAuditAssets.AltGridColor = m_AltColor
            ' Only the audit assets form receives the registry key to collect.
            m_frmAuditAssets.RegKeyToCollect = m_RegKeyToCollect                                                            '#A57B

            m_frmUpgradeDatabaseAdvisor = New frmUpgradeDatabaseAdvisor
            m_frmUpgradeDatabaseAdvisor.db = m_db

            'Create local network dataset
            Try
                ' The two tables are defined with their columns before ReadXml, so the cached file
                ' is read into this shape.
                m_dsNetworkScan = New DataSet("NetworkScan")                            'Network scan dataset
                Dim dt As DataTable
                dt = New DataTable("AssetsFound")                                       'Assets found
                dt.Columns.Add("Domain", GetType(System.String))
                dt.Columns.Add("ServerName", GetType(System.String))
                m_dsNetworkScan.Tables.Add(dt)
                dt = New DataTable("NetworkScanList")                                   'Scan routines
                dt.Columns.Add("StartAddr", GetType(System.String))
                dt.Columns.Add("EndAddr", GetType(System.String))
                m_dsNetworkScan.Tables.Add(dt)
                ' The cache file is missing on a first run, so ReadXml throws and the inner Catch
                ' only traces it. In that case the scan time stays unset, the audit form gets no
                ' network table, and NetworkResourceToTree is not called.
                m_dsNetworkScan.ReadXml(UserSettings.UserBase & "\" & UserSettings.NetworkScanCache)
                m_NetworkScanTime = File.GetLastWriteTime(UserSettings.UserBase & "\" & UserSettings.NetworkScanCache)
                ' The audit form holds the same DataTable instance, not a copy made here.
                m_frmAuditAssets.UpdateNetworkResource = m_dsNetworkScan.Tables("AssetsFound")
                NetworkResourceToTree()                                                                             '#B03X
            Catch ex As Exception
                Trace.WriteLine("frmMain.frmMain_Load Err " & ex.Message)
            End Try

            UltraTree1.Override.ActiveNodeAppearance.BackColor = SystemColors.Highlight
            UltraTree1.Override.ActiveNodeAppearance.ForeColor = Color.White

            Try
                Trace.WriteLine("frmMain.frmMain_Load Setup Query change notification")
                Dim watcher As FileSystemWatcher
                ' An empty Filter watches every file. Changed, Created and Deleted share one
                ' handler, while Renamed needs its own because it receives RenamedEventArgs.
                ' SynchronizingObject is not set, so these events are raised on thread-pool
                ' threads, not the UI thread.
                watcher = New FileSystemWatcher(Path.Combine(UserSettings.AppBase, "Queries", "Standard"))
                watcher.NotifyFilter = NotifyFilters.LastWrite Or NotifyFilters.FileName Or NotifyFilters.DirectoryName
                watcher.Filter = ""
                watcher.IncludeSubdirectories = True
                AddHandler watcher.Changed, AddressOf OnSQLStandardChanged
                AddHandler watcher.Created, AddressOf OnSQLStandardChanged
                AddHandler watcher.Deleted, AddressOf OnSQLStandardChanged
                AddHandler watcher.Renamed, AddressOf OnSQLStandardRenamed
                watcher.EnableRaisingEvents = True
                ' The standard queries live under AppBase and the user's own queries under
                ' UserBase. If the standard folder is missing, its constructor throws and the
                ' "Mine" watcher is never created either.
                watcher = New FileSystemWatcher(Path.Combine(UserSettings.UserBase, "Queries", "Mine"))
                watcher.NotifyFilter = NotifyFilters.LastWrite Or NotifyFilters.FileName Or NotifyFilters.DirectoryName
                watcher.Filter = ""
                watcher.IncludeSubdirectories = True
                AddHandler watcher.Changed, AddressOf OnSQLMineChanged
                AddHandler watcher.Created, AddressOf OnSQLMineChanged
                AddHandler watcher.Deleted, AddressOf OnSQLMineChanged
                AddHandler watcher.Renamed, AddressOf OnSQLMineRenamed
                watcher.EnableRaisingEvents = True

            Catch ex As Exception
                Trace.WriteLine("frmMain.frmMain_Load Err " & ex.Message)
            End Try

            ' CInt turns the fixed string into an Integer. The hidden support and diagnostic tools
            ' are shown only when the SupportMenu setting equals that exact value; otherwise they
            ' keep their designer visibility.
            If UserSettings.SupportMenu = CInt("1729420") Then
                UltraToolbarsManager1.Tools.Item("ID_Support").SharedProps.Visible = True
                UltraToolbarsManager1.Tools.Item("ID_LoadINVFile").SharedProps.Visible = True
                UltraToolbarsManager1.Tools.Item("ID_InvFileToXML").SharedProps.Visible = True
                UltraToolbarsManager1.Tools.Item("ID_XMLFileToInv").SharedProps.Visible = True
                UltraToolbarsManager1.Tools.Item("ID_LocalSoftwareDictionary").SharedProps.Visible = True
                UltraToolbarsManager1.Tools.Item("ID_LoadResolveFile").SharedProps.Visible = True
                UltraToolbarsManager1.Tools.Item("ID_Registration").SharedProps.Visible = True
                UltraToolbarsManager1.Tools.Item("ID_WMIBrowser").SharedProps.Visible = True
            End If

            ' Both tables get only a schema here and start with no rows. Every column is a String,
            ' so values such as Vertical, NegativeRed or QueryNum are held as text.
            m_Queries = New DataTable
            m_Operations = New DataTable
            m_Queries.Columns.Add("Title", System.Type.GetType("System.String"))
            m_Queries.Columns.Add("SQL", System.Type.GetType("System.String"))
            m_Queries.Columns.Add("Vertical", System.Type.GetType("System.String"))
            m_Queries.Columns.Add("Heading", System.Type.GetType("System.String"))
            m_Queries.Columns.Add("NegativeRed", System.Type.GetType("System.String"))
            m_Queries.Columns.Add("OneTable", System.Type.GetType("System.String"))

            m_Operations.Columns.Add("QueryNum", System.Type.GetType("System.String"))
            m_Operations.Columns.Add("ColumnName", System.Type.GetType("System.String"))
            m_Operations.Columns.Add("Operation", System.Type.GetType("System.String"))
            m_Operations.Columns.Add("Arg1", System.Type.GetType("System.String"))
            m_Operations.Columns.Add("Arg2", System.Type.GetType("System.String"))
            m_Operations.Columns.Add("Arg3", System.Type.GetType("System.String"))

            ' These forms also share m_db, so they depend on the connection string set earlier.
            m_frmResolveSoftware = New frmResolveSoftware
            m_frmResolveSoftware.db = m_db

            m_frmEasyBuilder = New frmEasyBuilder
            m_frmEasyBuilder.db = m_db

            m_frmTableFieldMapper = New frmTableFieldMapper
            m_frmTableFieldMapper.db = m_db

            ' The dock layout is restored only when the saved file exists. A damaged file is
            ' traced and skipped, leaving the designer layout in place.
            If File.Exists(UserSettings.UserBase & "\DockManager.xml") Then
                Try
                    Using dockStream As FileStream = File.OpenRead(UserSettings.UserBase & "\DockManager.xml")
                        UltraDockManager1.LoadFromXML(dockStream)
                    End Using
                Catch ex As Exception
                    Trace.WriteLine("frmMain.frmMain_Load Err " & ex.Message)
                End Try
            End If

            ' The stream is declared outside the Try so the Finally can close it even when
            ' LoadFromXml throws.
            Dim f As FileStream = Nothing
            Try
                Dim userBase As String = UserSettings.UserBase
                ' GetDirectoryName drops the last part of the path, so unless UserBase ends with a
                ' separator, ToolBarInfo.xml is read from the folder that contains UserBase, not
                ' from UserBase itself.
                Dim dirPath As String = Path.GetDirectoryName(userBase)
                Dim filePath As String = dirPath & "\ToolBarInfo.xml"

                If File.Exists(filePath) Then
                    f = File.Open(filePath, FileMode.Open)
                    ' The saved toolbar layout loads after the popups are built, so the saved
                    ' settings are applied on top of the tools created above.
                    UltraToolbarsManager1.LoadFromXml(f)
                End If

            Catch ex As Exception
                Trace.WriteLine("frmMain.frmMain_Load ToolBar err " & ex.Message)

            Finally
                If Not f Is Nothing Then f.Close()
            End Try

            ' RunOnIdle runs each time the application's message queue becomes empty, not just
            ' once.
            AddHandler Application.Idle, AddressOf RunOnIdle
            ' SystemEvents.TimeChanged fires when the user changes the system clock.
            AddHandler SystemEvents.TimeChanged, AddressOf SystemTimeChanged        '#A90K
            ' The splash screen is closed only when loading reaches this point; an exception
            ' earlier sends control to the outer Catch and skips this line.
            If SplashScreenBW.Running Then SplashScreenBW.CloseSplashScreen()
        Catch ex As Exception
            ' Any step that throws outside the inner Try blocks ends the load here, leaving every
            ' later step undone; LogError receives False as its third argument.
            LogError("frmMain.frmMain_Load", ex, False)
        End Try
    End Sub                                                                    'frmMain_Load
End Class
