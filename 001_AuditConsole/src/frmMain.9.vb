Option Strict Off
Option Explicit On
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win
Imports System.IO
Imports System.Threading

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Routes every menu and toolbar command, named by its tool key string, to the code that
    ''' carries it out. Most cases open a modal dialog and hand it the shared DBAccess in m_db and
    ''' the grid colours, then act on its DialogResult. Afterwards they usually call TreeRefresh,
    ''' with m_NodeToSelectOnTreeRefresh or m_AssetNodeToSelectOnTreeRefresh saying which node to
    ''' select. Some commands chain by calling Cmds again with another key, such as import → resolve
    ''' or refresh, page setup → print, or licence → about. Those inner calls catch their own
    ''' errors. Any exception in a command ends in LogError instead of reaching the toolbar event.
    ''' Keys that match no case are either saved-query tools, found by prefix and run from their
    ''' Tag, or are traced as unknown.
    ''' </summary>
    Private Sub Cmds(ByVal Key As String)
        ' The Try covers the whole dispatch, so a failure in any case, such as a bad cast of a
        ' popup Tag or a missing active node, is logged and the command simply stops.
        Try
            ' The blank trace lines around the key make each command easy to find in the trace
            ' output.
            Trace.WriteLine("")
            Trace.WriteLine("frmMain.Cmds " & Key)
            Trace.WriteLine("")
            ' Keys are matched as exact strings. Anything not listed falls through to Case Else,
            ' which handles saved-query tools and traces the rest as unknown.
            Select Case Key
                Case "ID_Exit"
                    Trace.WriteLine("frmMain.Cmds EXIT called")
                    ' Hiding before Close takes the window off screen before the close sequence
                    ' runs.
                    Me.Hide()
                    Me.Close()

                ' The top-level menu headers also raise tool keys. Listing them here with no
                ' action keeps them out of Case Else, so they are never traced as unknown tools.
                Case "ID_File"
                    ' do nothing - this is the standard File menu item

                Case "ID_Edit"
                    ' do nothing - this is the standard Edit menu item

                Case "ID_View"
                    ' do nothing - this is the standard View menu item

                Case "ID_Reports"
                    ' do nothing - this is the standard Reports menu item

                Case "ID_Tools"
                    ' do nothing - this is the standard Tools menu item

                Case "ID_Help"
                    ' do nothing - this is the standard Help menu item

                Case "ID_Copy"
                    CopyGridToClipBoard()

                Case "ID_SelectAll"
                    ' Select all and invert selection share one helper over UltraGrid1.Rows and
                    ' differ only in the Boolean: False for this key, True for ID_InvertSelection.
                    SelectAllGridRows(UltraGrid1.Rows, False)

                Case "ID_InvertSelection"
                    SelectAllGridRows(UltraGrid1.Rows, True)

                Case "ID_Registration"
                    Utils.Registration()

                Case "ID_CompactAndRepairJetDatabase"
                    ' The compact-and-repair dialog only gathers confirmation. The compaction
                    ' itself is not done in this method.
                    Dim dlgCompact As New frmCompactAndRepairJet()
                    dlgCompact.ShowDialog(Me)
                    If dlgCompact.DialogResult = Windows.Forms.DialogResult.OK Then
                        Trace.WriteLine("frmMain.Cmds JetPath '" & m_db.JetPath & "'")
                        ' The Jet path is copied into CompactJetDBPath before the form closes, so
                        ' the path is still held after this window is gone. An empty JetPath, as
                        ' when no Jet database is open, leaves the form open and nothing else
                        ' happens.
                        CompactJetDBPath = m_db.JetPath
                        If CompactJetDBPath.Length > 0 Then
                            Trace.WriteLine("frmMain.Cmds Compact & Repair JetDb - Closing Main Form")
                            Me.Close()
                        End If
                    End If

                Case "ID_ImportgalnoFenData"
                    ' The import dialog only collects the source. The copy runs in the status
                    ' form, which gets both ends of the transfer.
                    Dim dlgImportData As New frmImportgalnoFenData()
                    dlgImportData.ShowDialog()
                    If dlgImportData.DialogResult = Windows.Forms.DialogResult.OK Then
                        Dim frmImportStatus As New frmImportgalnoFenDataStatus()
                        ' The destination gets its own DBAccess built from the saved connection
                        ' string rather than the shared m_db. The Finally shuts it down even when
                        ' the status dialog throws.
                        Dim db1 As DBAccess = New DBAccess
                        Try
                            db1.ConnectionString = UserSettings.DataBaseConnection
                            frmImportStatus.dest_db = db1
                            frmImportStatus.SourceConnectionString = dlgImportData.SourceConnectionString
                            frmImportStatus.ShowDialog()
                        Catch ex As Exception
                            Trace.WriteLine("frmMain.Cmds Err " & ex.Message)
                        Finally
                            db1.Shutdown()
                        End Try

                        ' at the end of an import, a request to resolve immediately is
                        ' possible. This is done here
                        If dlgImportData.chkResolveUnmatchedSoftware.Checked Then
                            ' The follow-up runs whether or not the import succeeded, because the
                            ' import error is caught above. The checkbox picks between full
                            ' resolution and a plain dictionary refresh.
                            Cmds("ID_ResolveSoftware")
                        Else
                            Cmds("ID_RefreshDictionary")
                        End If
                    End If

                Case "ID_AddComputer"
                    Dim dlgAddComputer As New frmAddComputer()
                    ' The add-computer dialog receives the shared database and the grid column
                    ' map. The tree is refreshed afterwards whatever button closed the dialog.
                    dlgAddComputer.db = m_db
                    dlgAddComputer.dtMap = m_dtGridColumnMap
                    dlgAddComputer.ShowDialog(Me)
                    Call TreeRefresh()

                Case "ID_AddGeneralEquipment"
                    Dim stbt As Infragistics.Win.UltraWinToolbars.StateButtonTool = UltraToolbarsManager1.Tools("ID_HtmlView")
                    ' If the HTML view toggle is on, it is switched off with
                    ' m_IgnoreHtmlViewChange raised first. The ID_HtmlView case below then clears
                    ' the flag instead of calling GridOrHtml, so this one toggle change is
                    ' absorbed.
                    If stbt.Checked Then
                        m_IgnoreHtmlViewChange = True
                        stbt.Checked = False
                    End If
                    ' The general-equipment node becomes active, selected and scrolled into view.
                    ' Adding equipment then happens from that node.
                    UltraTree1.ActiveNode = nNodeGen
                    UltraTree1.ActiveNode.Selected = True
                    UltraTree1.ActiveNode.BringIntoView()

                Case "ID_LoadReport"
                    Dim report_dlg As New OpenFileDialog
                    report_dlg.Title = "Select report to load"
                    report_dlg.Filter = "html files (*.html)|*.html|All files (*.*)|*.*"
                    report_dlg.FilterIndex = 1
                    report_dlg.CheckFileExists = True
                    report_dlg.InitialDirectory = UserSettings.UserBase & "\Reports"
                    report_dlg.RestoreDirectory = True
                    If report_dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        Try
                            ' The current result tables are emptied before the report is shown, so
                            ' the grid no longer holds the previous query's data. This happens
                            ' before the file is read, so a failed load still leaves them cleared.
                            m_CurrentDS.Tables.Clear()
                            ' m_IgnoreSelect is raised before the tree moves to rMyReports, so it
                            ' is already set during that node change.
                            m_IgnoreSelect = True
                            UltraTree1.ActiveNode = rMyReports
                            UltraTree1.ActiveNode.Selected = True
                            UltraTree1.ActiveNode.BringIntoView()
                            ' The chosen report is copied text-for-text into m_tmpHTMLFile and the
                            ' browser shows that copy. ID_SaveReport later copies the same
                            ' temporary file, so a loaded report can be saved again unchanged.
                            Using txt As TextWriter = New StreamWriter(m_tmpHTMLFile)
                                Using rdr As StreamReader = System.IO.File.OpenText(report_dlg.FileName)
                                    txt.Write(rdr.ReadToEnd())
                                End Using
                                txt.Flush()
                                txt.Close()
                            End Using
                            ' The grid is hidden and the browser shown. This visibility state is
                            ' what ID_Print, ID_PrintPreview and ID_SaveReport test to decide
                            ' between grid output and HTML output.
                            UltraGrid1.Visible = False
                            AxWebBrowser1.Navigate(m_tmpHTMLFile)
                            AxWebBrowser1.Visible = True
                            AxWebBrowser1.Width = 1000

                            ' Setting this lets Print and Print Preview use the browser path while
                            ' the grid is hidden. The flag is only set once a report has loaded
                            ' without error.
                            ReportReadyToPrint = True
                        Catch ex As Exception
                            Trace.WriteLine("frmMain.Cmds Err " & ex.Message)
                            ' Read or copy failures are shown with the exception's own message.
                            ' The trace gets the same text.
                            Dim msg As New frmShowMessage
                            msg.Text = "Failed to load"
                            msg.Message = ex.Message
                            msg.ShowDialog(Me)
                        End Try
                    End If

                Case "ID_SaveReport"
                    Dim report_dlg As New SaveFileDialog
                    report_dlg.Title = "Select report name"
                    report_dlg.FilterIndex = 1
                    report_dlg.InitialDirectory = UserSettings.UserBase & "\Reports"
                    report_dlg.RestoreDirectory = True
                    ' The offered file type follows the visible view: HTML when the browser is
                    ' showing a report, tab-separated text when the grid is showing.
                    If AxWebBrowser1.Visible Then
                        report_dlg.Filter = "html files (*.html)|*.html|All files (*.*)|*.*"
                    Else
                        report_dlg.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*"
                    End If
                    If report_dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        Try
                            ' An existing target is deleted first because File.Copy without the
                            ' overwrite flag throws when the destination exists. The dialog's own
                            ' overwrite prompt has already let the user confirm.
                            If System.IO.File.Exists(report_dlg.FileName) Then
                                System.IO.File.Delete(report_dlg.FileName)
                            End If
                            If AxWebBrowser1.Visible Then
                                ' In HTML mode the temporary report file is saved as it stands.
                                ' Otherwise the grid is written out by DumpGridToTabFormat.
                                System.IO.File.Copy(m_tmpHTMLFile, report_dlg.FileName)
                            Else
                                DumpGridToTabFormat(report_dlg.FileName)
                            End If
                        Catch ex As Exception
                            Trace.WriteLine("frmMain.Cmds Err " & ex.Message)
                            Dim msg As New frmShowMessage
                            msg.Text = "Failed to save"
                            msg.Message = ex.Message
                            msg.ShowDialog(Me)
                        End Try
                    End If

                Case "ID_Print"
                    ' The grid is printed when it is visible. Otherwise the browser report is
                    ' printed, but only if one was loaded.
                    If UltraGrid1.Visible Then
                        Dim PrintError As Boolean = True
                        Try
                            ' PrintError starts True and is cleared only after Print returns. Any
                            ' exception therefore leaves it True and is reported as no printers
                            ' installed, whatever its real cause; the real message goes only to
                            ' the trace.
                            UltraGrid1.Print()
                            PrintError = False
                        Catch ex As Exception
                            Trace.WriteLine("frmMain.Cmds Err " & ex.Message)
                        End Try
                        If PrintError Then
                            Dim msg As New frmShowMessage
                            msg.Text = "Print"
                            msg.Message = "No printers installed"
                            msg.ShowDialog(Me)
                        End If
                    Else
                        If ReportReadyToPrint Then
                            ' IEPrintOrPreview takes True here to print and False under
                            ' ID_PrintPreview to preview.
                            IEPrintOrPreview(True)
                        End If
                    End If

                Case "ID_PrintPreview"
                    If UltraGrid1.Visible Then
                        Dim PrintError As Boolean = True
                        Try
                            ' Same pattern as ID_Print, with PrintPreview in place of Print.
                            UltraGrid1.PrintPreview()
                            PrintError = False
                        Catch ex As Exception
                            Trace.WriteLine("frmMain.Cmds Err " & ex.Message)
                        End Try
                        If PrintError Then
                            Dim msg As New frmShowMessage
                            msg.Text = "Print"
                            msg.Message = "No printers installed"
                            msg.ShowDialog(Me)
                        End If
                    Else
                        If ReportReadyToPrint Then
                            IEPrintOrPreview(False)
                        End If
                    End If

                Case "ID_PageSetup"
                    Dim PrintSetup As New frmPageSetup
                    PrintSetup.ShowDialog(Me)
                    ' Abort means the page setup dialog failed and left its reason in
                    ' ErrorMessage. OK may also carry a request to print or preview.
                    If PrintSetup.DialogResult = Windows.Forms.DialogResult.Abort Then
                        Dim msg As New frmShowMessage
                        msg.Text = "Print"
                        msg.Message = PrintSetup.ErrorMessage
                        msg.ShowDialog(Me)
                    Else
                        If PrintSetup.DialogResult = Windows.Forms.DialogResult.OK Then
                            ' The print request is checked before preview. If both are set, only
                            ' Print runs. The chained Cmds call goes through the same
                            ' grid-or-browser choice as the toolbar button.
                            If PrintSetup.PrintRequested Then
                                Cmds("ID_Print")
                            ElseIf PrintSetup.PrintPreviewRequested Then
                                Cmds("ID_PrintPreview")
                            End If
                        End If
                    End If

                Case "ID_Open"
                    ' The tree moves to the network-scan node before the dialog opens, so the view
                    ' no longer depends on the database about to be replaced.
                    UltraTree1.ActiveNode = rMyNetworkScan
                    UltraTree1.ActiveNode.Selected = True
                    Dim dlg As New frmOpenDatabase
                    dlg.InitialDirectory = UserSettings.UserBase & "\Databases"
                    dlg.CreateDB = False    ' this is OPEN dlg
                    ' The SQL fields are prefilled from the values kept from the last successful
                    ' open. They are written back only on OK, so cancelling keeps the previous
                    ' values.
                    dlg.txtSQLServerName.Text = m_frmOpenDB_ServerName
                    dlg.txtSQLDatabaseName.Text = m_frmOpenDB_DatabaseName
                    dlg.txtSQLUserName.Text = m_frmOpenDB_UserName
                    dlg.txtSQLPassword.Text = m_frmOpenDB_Password
                    Dim dr As DialogResult = dlg.ShowDialog(Me)
                    If dr = Windows.Forms.DialogResult.OK Then
                        Trace.WriteLine("frmMain.Cmds Open Database")
                        m_frmOpenDB_ServerName = dlg.txtSQLServerName.Text
                        m_frmOpenDB_DatabaseName = dlg.txtSQLDatabaseName.Text
                        m_frmOpenDB_UserName = dlg.txtSQLUserName.Text
                        m_frmOpenDB_Password = dlg.txtSQLPassword.Text
                        ' From here the dialog result is committed: the background is reset and
                        ' the new connection is built and applied.
                        SetDefaultBackGround()

                        ' Two strings are built. ConnectionString is stored and used by the
                        ' program and carries the SQL password as returned by EnDeCrypt.
                        ' ConnectionStringForDBVer carries the password as entered and is used
                        ' only to read the database version below. Without a password the two are
                        ' identical.
                        Dim ConnectionString As String = Nothing
                        Dim ConnectionStringForDBVer As String = Nothing

                        Select Case dlg.DBTypeSelected
                            Case frmOpenDatabase.dbType.Jet
                                Dim jf As String = dlg.JetFileName

                                ' A bare file name is placed in the databases folder under
                                ' UserBase. For example, "assets.mdb" becomes UserBase & "\" &
                                ' DatabasesFolder & "\assets.mdb". A name that already has a
                                ' directory is used as given. The full path is written back into
                                ' the dialog.
                                If Path.GetDirectoryName(dlg.JetFileName) = "" Then
                                    jf = UserSettings.UserBase & "\" & UserSettings.DatabasesFolder & "\" & jf

                                    ' only assume Database folder if no path give - if path given then trust it!

                                    ' update dlg which loses focus, if file pnot found during a database create
                                    dlg.JetFileName = jf
                                End If
                                ' Single quotes in the path are doubled because Data Source is
                                ' wrapped in single quotes. For example, C:\Data's\a.mdb becomes
                                ' 'C:\Data''s\a.mdb'. Jet is opened as Admin with an empty
                                ' password.
                                ConnectionString = "Provider='Microsoft.Jet.OLEDB.4.0';Data Source='" & jf.Replace("'", "''") & "';User ID=Admin;Password=;"
                                ConnectionStringForDBVer = ConnectionString
                            Case frmOpenDatabase.dbType.SQL
                                ConnectionString = "Provider='SQLOLEDB';Data Source='" & dlg.SQLServerName.Replace("'", "''") & "';Initial Catalog='" & dlg.SQLDatabaseName.Replace("'", "''") & "';"
                                ' Integrated security appends SSPI and nothing else, so both
                                ' strings stay equal.
                                If dlg.SQLSecurityToUse = frmOpenDatabase.SQLSecurityMode.Integrated Then
                                    ConnectionString &= "integrated security=SSPI;"
                                    ConnectionStringForDBVer = ConnectionString
                                Else
                                    ' The user id is appended before the strings split, so both
                                    ' share it. Only the password part differs between them.
                                    ConnectionString &= "user id='" & dlg.SQLUserName.Replace("'", "''") & "';"
                                    ConnectionStringForDBVer = ConnectionString
                                    ConnectionString &= "password=" & EnDeCrypt(dlg.SQLPassword) & ";"
                                    ConnectionStringForDBVer &= "password=" & dlg.SQLPassword & ";"
                                End If
                            Case frmOpenDatabase.dbType.MSDE
                                ' The MSDE choice always targets a named instance on the local
                                ' computer, with a fixed catalog and the sa account. It splits the
                                ' password between the two strings the same way as SQL
                                ' authentication.
                                ConnectionString = "Provider='SQLOLEDB';Data Source='" & SystemInformation.ComputerName & "\galnoFen';Initial Catalog='GALNOFENSQL';"
                                ConnectionStringForDBVer = ConnectionString
                                ConnectionString &= "user id=sa;password=" & EnDeCrypt("<sa-password>") & ";"
                                ConnectionStringForDBVer &= "user id=sa;password=<sa-password>;"
                        End Select

                        ' The new string is pushed into the saved user settings, the shared m_db
                        ' and the two long-lived forms before UpdateDBConnection. This keeps every
                        ' holder of a connection string on the same database.
                        UserSettings.DataBaseConnection = ConnectionString
                        m_db.ConnectionString = ConnectionString
                        m_frmInventoryUpdate.DataBaseConnection = ConnectionString
                        m_frmAuditAssets.DataBaseConnection = ConnectionString
                        UpdateDBConnection()

                        ' ************************************************************************
                        ' find out the reported Database version, and compare 
                        ' it to the one we last saw (stored in XML file)
                        ' ************************************************************************
                        Dim dbver As String = GetDBVersion(ConnectionStringForDBVer)
                        ' An empty version skips the check. So does a Nothing result from
                        ' GetUpgradeFile. "UpToDate" means no upgrade is needed. Any other value
                        ' forces the upgrade advisor, and OK from it closes the main form and
                        ' leaves before the menus are enabled.
                        If dbver.Length > 0 Then
                            Dim upgradefile As String = Utils.GetUpgradeFile(dbver)
                            If Not upgradefile Is Nothing Then
                                If upgradefile <> "UpToDate" Then
                                    m_frmUpgradeDatabaseAdvisor.db = m_db
                                    m_frmUpgradeDatabaseAdvisor.ForceAdvisory()
                                    If m_frmUpgradeDatabaseAdvisor.ShowDialog() = Windows.Forms.DialogResult.OK Then
                                        Me.Close()
                                        Exit Sub
                                    End If
                                End If
                            End If
                        End If

                        ' After a successful open the menus are enabled. m_RegKeyToCollect is
                        ' reset so registry keys from the old database are not used;
                        ' ID_RemoteAuditRegistryKeys rebuilds it via UpdateRegKeyToCollect. The
                        ' tree is then rebuilt from the new database.
                        EnableMenus(True)
                        m_RegKeyToCollect = Nothing
                        TreeRefresh()

                        ' make sure udetails is no longer stale!
                        Utils.ClearAssertSummaryCache(UserSettings.UserBase & UserSettings.AssetSummaryCache)
                        StartAssetTableMapThread()
                    End If

                Case "ID_New"
                    UltraTree1.ActiveNode = rMyNetworkScan
                    UltraTree1.ActiveNode.Selected = True
                    ' Menus are enabled and the tree rebuilt only when CreateNewDataBase returns
                    ' True. A cancelled or failed create leaves the menus as they were.
                    If CreateNewDataBase(False, False) Then
                        EnableMenus(True)
                        TreeRefresh()

                        ' make sure udetails is no longer stale!
                        Utils.ClearAssertSummaryCache(UserSettings.UserBase & UserSettings.AssetSummaryCache)
                        StartAssetTableMapThread()
                    End If

                Case "ID_UpgradeV7Database"
                    UltraTree1.ActiveNode = rMyNetworkScan
                    UltraTree1.ActiveNode.Selected = True
                    ' The upgrade runs directly, without the advisory used on open. The refresh
                    ' tail runs whatever the upgrade's outcome.
                    m_frmUpgradeDatabaseAdvisor.UpgradeDatabase()
                    EnableMenus(True)
                    TreeRefresh()

                    ' make sure udetails is no longer stale!
                    Utils.ClearAssertSummaryCache(UserSettings.UserBase & UserSettings.AssetSummaryCache)
                    StartAssetTableMapThread()

                Case "ID_ScanNetwork"
                    ' The order matters: resources are gathered first, then drawn into the tree,
                    ' then the status is updated from them.
                    UpdateNetworkResources()
                    NetworkResourceToTree()
                    UpdateNetworkStatus()

                Case "ID_RemoteAuditOptions"
                    Dim frmRemoteOptions As New frmOptions
                    ' The options dialog receives the live NetworkScanList table object, not a
                    ' copy, and opens on the tab keyed "Remote audit". HasOptionsChanged then
                    ' applies whatever the dialog changed.
                    frmRemoteOptions.dtNetworkScanList = m_dsNetworkScan.Tables("NetworkScanList")
                    frmRemoteOptions.UltraTabControl1.Tabs("Remote audit").Selected = True
                    frmRemoteOptions.ShowDialog(Me)
                    HasOptionsChanged(frmRemoteOptions)

                Case "ID_AuditNetworkAssets"
                    AuditAssets()

                Case "ID_LoadINVFile"
                    SelectAndLoadInvFiles()

                Case "ID_TreeRefresh"
                    TreeRefresh()

                Case "ID_AgentConfig"
                    Dim frmRemoteOptions As New frmAgentConfig
                    frmRemoteOptions.ShowDialog(Me)

                Case "ID_LocalSoftwareDictionary"
                    Dim frmSoftwareDict As New frmSoftwareDictionary
                    ' The dictionary editor works directly on the shared database connection. No
                    ' refresh follows here.
                    frmSoftwareDict.db = m_db
                    frmSoftwareDict.ShowDialog(Me)

                Case "ID_Audit"
                    Dim nodeKey As String = ""
                    ' GetActiveNodeInfo returns a one-letter node type and fills nodeKey by
                    ' reference. A Nothing result means there is no active node, and the command
                    ' does nothing.
                    Dim key2 As String = GetActiveNodeInfo(nodeKey, Nothing)
                    If key2 Is Nothing Then
                        ' no active node
                    Else
                        Select Case key2
                            Case "S"   ' single asset ID
                                ' both tree and grid
                                m_AssetNodeToSelectOnTreeRefresh = AuditAsset(nodeKey)
                            Case "B"  ' from grid - datarow - AID required for all audit types
                                ' For "B" the key is an AID from the grid and is looked up in
                                ' m_dtTreeAsset. For example, key 42 gives the filter "AID=42".
                                Dim rowB() As DataRow = m_dtTreeAsset.Select("AID=" & nodeKey)
                                Dim id As String = Nothing

                                ' Only an exact single match with a non-null AssetID is audited.
                                ' Zero or duplicate rows leave id as Nothing. Item(0) is read by
                                ' position, so AssetID must be the first column of m_dtTreeAsset.
                                If rowB.Length = 1 Then
                                    If Not rowB(0).IsNull("AssetID") Then
                                        id = rowB(0).Item(0)    ' MUST be AssetID since this is what audit wants
                                    End If
                                End If

                                ' The computers node is made active before the audit, so the
                                ' refresh afterwards starts from that list.
                                UltraTree1.ActiveNode = nNodeComp

                                UltraTree1.ActiveNode.Selected = True
                                If Not id Is Nothing Then
                                    m_AssetNodeToSelectOnTreeRefresh = AuditAsset(id)
                                End If
                        End Select
                        ' The tree refreshes after any recognised type, even when no audit ran
                        ' because the AID lookup failed.
                        Call TreeRefresh()
                    End If

                Case "ID_AssetDelete"
                    ' The asset key comes from the Tag of dbPopup, not from the active node, so
                    ' this command acts on the item the popup was opened for.
                    Dim nodeKey As String = dbPopup.Tag
                    DeleteAsset(nodeKey)

                Case "ID_DeleteCurrentRecord"
                    Dim nodeKey As String = ""
                    Dim key2 As String = GetActiveNodeInfo(nodeKey, Nothing)
                    If key2 Is Nothing Then
                        ' no active node
                    Else
                        Select Case key2
                            ' Only these node types are deleted singly. CInt throws on a
                            ' non-numeric key, and the outer handler logs it.
                            Case "l", "m", "B", "G"
                                DeleteAsset(CInt(nodeKey))
                        End Select
                    End If

                    ' With no active node key2 is Nothing. VB string comparison treats Nothing as
                    ' empty, so this test is simply False. Only the three record-list nodes delete
                    ' the grid selection.
                    If key2 = "M" Then
                        Select Case nodeKey
                            Case "Win32ComputerRecords", "MacComputerRecords", "LinuxComputerRecords"
                                DeleteSelectedAssets()
                        End Select
                    End If

                Case "ID_InventoryUpdate"
                    ' With no open database a message is shown, the menus are disabled to match,
                    ' and the command stops before the update form opens.
                    If m_db.IsDBOpen = False Then
                        Dim msg As New frmShowMessage
                        msg.Text = "Database connection"
                        msg.Message = "No database has been selected"
                        msg.ShowDialog(Me)
                        EnableMenus(False)
                        Exit Sub
                    End If
                    m_frmInventoryUpdate.MainGridColor = m_MainColor
                    m_frmInventoryUpdate.AltGridColor = m_AltColor
                    Dim dr As DialogResult = m_frmInventoryUpdate.ShowDialog(Me)
                    ' m_TreeRefreshRequired is read after the update dialog closes. When it is
                    ' set, pending UI messages are pumped and the thread waits two seconds before
                    ' the tree refresh and DeleteLoginRecords run.
                    If m_TreeRefreshRequired Then
                        Application.DoEvents()
                        Thread.Sleep(2000)
                        TreeRefresh()
                        DeleteLoginRecords()
                    End If

                Case "ID_AgentBuilderWizard"
                    Dim frm As New frmAgentBuilderWizard
                    frm.MainGridColor = m_MainColor
                    frm.AltGridColor = m_AltColor
                    frm.db = m_db
                    frm.ShowDialog(Me)

                Case "ID_InvFileToXML"
                    Dim frm As New frmInvFileToXML
                    frm.ShowDialog(Me)

                Case "ID_XMLFileToInv"
                    XMLFileToInv()

                Case "ID_Options"
                    Dim frmOptions As New frmOptions
                    ' Same options dialog as ID_RemoteAuditOptions, opened on its default tab.
                    frmOptions.dtNetworkScanList = m_dsNetworkScan.Tables("NetworkScanList")
                    frmOptions.ShowDialog(Me)
                    HasOptionsChanged(frmOptions)

                Case "ID_DeleteAllAssets"
                    DeleteAllAssets()

                Case "ID_About"
                    Dim dlg As New frmAbout
                    dlg.db = m_db
                    dlg.ShowDialog(Me)

                Case "ID_CheckForUpdates"
                    ' Only the DownloadReady status opens the upgrade dialog. If it reports
                    ' Installing afterwards, the main form closes. Every other known status only
                    ' shows a message.
                    Select Case frmUpgrade.Status
                        Case frmUpgrade.eUpgradeStatus.DownloadReady
                            frmUpgrade.ShowDialog()
                            ' Installing is read after the modal dialog returns, so the close
                            ' happens only once the user has started the install there.
                            If frmUpgrade.Installing Then
                                Me.Close()
                            End If
                        Case frmUpgrade.eUpgradeStatus.NoneAvailable
                            MessageBox.Show("You are already running the most up-to-date version", "galnoFen Upgrade", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Case frmUpgrade.eUpgradeStatus.NoServerConnection
                            MessageBox.Show("An active Internet connection is required to check for updates", "galnoFen Upgrade", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Case frmUpgrade.eUpgradeStatus.ExpiredLicence
                            Dim dlg As New frmSupportExpired
                            ' The expired-support dialog is shown through the frmSupportExpired
                            ' class name.
                            frmSupportExpired.ShowDialog()
                    End Select

                Case "ID_AuditThisPC"
                    AuditThisPC()
                    ' The tree is refreshed so the newly audited local machine appears.
                    Call TreeRefresh()

                Case "ID_Pane_0"
                    Dim stbt As Infragistics.Win.UltraWinToolbars.StateButtonTool
                    stbt = UltraToolbarsManager1.Tools("ID_Pane_0")
                    ' The state button has already toggled when this runs, so Checked is the new
                    ' state: checked shows pane 0 and unchecked closes it.
                    Trace.WriteLine("frmMain.Cmds ID_Pane_0 " & CStr(stbt.Checked))
                    If stbt.Checked Then
                        UltraDockManager1.ControlPanes(0).Show()
                    Else
                        UltraDockManager1.ControlPanes(0).Close()
                    End If

                Case "ID_Pane_1"
                    Dim stbt As Infragistics.Win.UltraWinToolbars.StateButtonTool
                    stbt = UltraToolbarsManager1.Tools("ID_Pane_1")
                    Trace.WriteLine("frmMain.Cmds ID_Pane_1 " & CStr(stbt.Checked))
                    ' Pane 1 follows its state button the same way.
                    If stbt.Checked Then
                        UltraDockManager1.ControlPanes(1).Show()
                    Else
                        UltraDockManager1.ControlPanes(1).Close()
                    End If

                Case "ID_ResolveSoftware"
                    ' Without internet access the user is told, and the command falls back to a
                    ' plain dictionary refresh. Callers such as the import path therefore still
                    ' get their dictionary updated.
                    If Not Utils.InternetOK Then
                        Dim msg As New frmShowMessage
                        msg.Text = "Internet access"
                        msg.Message = "This function requires an active internet connection"
                        msg.ShowDialog(Me)
                        Trace.WriteLine("frmMain.Cmds Must have internet connection")
                        Cmds("ID_RefreshDictionary")
                    Else
                        If Utils.LicenceExpired Then
                            Trace.WriteLine("frmMain.Cmds Licence expired")
                            Dim msg As New frmShowMessage
                            msg.Text = "galnoFen"
                            msg.Message = "Licence expired"
                            msg.ShowDialog(Me)
                            ' After the expiry message, pending messages are pumped. If the
                            ' connection test passes, a fixed 800 by 700 browser window opens on
                            ' the vendor page and is disposed when closed.
                            Application.DoEvents()
                            If InternetOK() Then
                                Dim frm As New frmWebBrowser
                                frm.AxWebBrowser1.Navigate("www.vendor.example")
                                frm.WinSize = New Size(800, 700)
                                frm.ShowDialog(Me)
                                frm.Dispose()
                            End If
                        Else
                            ' The resolver is started before its dialog opens. The dictionary
                            ' refresh follows only when the dialog returns OK and the resolver
                            ' reports it is no longer running.
                            m_frmResolveSoftware.Start()
                            Dim dr As DialogResult = m_frmResolveSoftware.ShowDialog(Me)
                            If dr = Windows.Forms.DialogResult.OK Then
                                Trace.WriteLine("frmMain.Cmds Resolve OK")
                                If m_frmResolveSoftware.IsRunning = False Then
                                    Dim frm As New frmRefreshDictionary
                                    frm.db = m_db
                                    frm.ShowDialog(Me)
                                    Trace.WriteLine("frmMain.Cmds Refresh Dictionary -> " & frm.DialogResult.ToString)
                                    ' The software dictionary node is set as the node to select,
                                    ' so TreeRefresh lands the user on the updated records.
                                    m_NodeToSelectOnTreeRefresh = UltraTree1.GetNodeByKey("3")
                                    Call TreeRefresh()
                                End If
                            Else
                                Trace.WriteLine("frmMain.Cmds Resolve Cancel")
                            End If
                        End If
                    End If

                Case "ID_EasyBuilder"
                    Dim dr As DialogResult = m_frmEasyBuilder.ShowDialog(Me)
                    If dr = Windows.Forms.DialogResult.OK Then
                        ' The query text is built with marker lines that RunQuery reads. For
                        ' example, "##TITLE#", CrLf, "Easy builder", CrLf, "##SQL#", CrLf, then
                        ' the SQL from the builder.
                        Dim s As String = "##TITLE#" & vbCrLf
                        s &= "Easy builder" & vbCrLf
                        s &= "##SQL#" & vbCrLf
                        s &= m_frmEasyBuilder.sql
                        Dim sRetCode As String = RunQuery(s, True, True)
                        ' RunQuery returns an empty string on success. Any other text is its error
                        ' and is shown as-is.
                        If sRetCode.Length > 0 Then
                            Dim msg As New frmShowMessage
                            msg.Text = "Query Failed"
                            msg.Message = sRetCode
                            msg.ShowDialog(Me)
                        End If
                    End If

                Case "ID_SQLBuilder"
                    Dim fsb As New frmSQLBuilder
                    ' The SQL builder starts from the current report text, so it edits the last
                    ' query run.
                    fsb.SQL = m_CurrentReport
                    Dim dr As DialogResult = fsb.ShowDialog(Me)
                    If dr = Windows.Forms.DialogResult.OK Then
                        Dim sRetCode As String = RunQuery(fsb.SQL, True, True)
                        If sRetCode.Length > 0 Then
                            Dim msg As New frmShowMessage
                            msg.Text = "Query Failed"
                            msg.Message = sRetCode
                            msg.ShowDialog(Me)
                        End If
                    End If

                Case "ID_SQLLoad"
                    Dim sql_dlg As New OpenFileDialog
                    sql_dlg.Title = "Select SQL file to Load"
                    sql_dlg.Filter = "sql files (*.sql)|*.sql|All files (*.*)|*.*"
                    sql_dlg.FilterIndex = 1
                    sql_dlg.CheckFileExists = True
                    sql_dlg.InitialDirectory = UserSettings.UserBase & "\Queries\Mine"
                    sql_dlg.RestoreDirectory = True
                    If sql_dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        Try
                            ' The file's whole text goes to RunQuery unchanged. Its return code is
                            ' not checked here, so only failures to read the file reach the
                            ' message.
                            Using rdr As StreamReader = System.IO.File.OpenText(sql_dlg.FileName)
                                RunQuery(rdr.ReadToEnd(), True, True)
                            End Using
                        Catch ex As Exception
                            Trace.WriteLine("frmMain.Cmds Err " & ex.Message)
                            Dim msg As New frmShowMessage
                            msg.Text = "Failed to load"
                            msg.Message = ex.Message
                            msg.ShowDialog(Me)
                        End Try
                    End If

                Case "ID_SQLSave"
                    ' Saving is offered only when a current query exists. Nothing or an empty
                    ' string does nothing.
                    If m_CurrentReport IsNot Nothing AndAlso m_CurrentReport.Length > 0 Then
                        Dim sql_dlg As New SaveFileDialog
                        sql_dlg.Title = "Select SQL file name"
                        sql_dlg.Filter = "txt files (*.sql)|*.sql|All files (*.*)|*.*"
                        sql_dlg.FilterIndex = 1
                        sql_dlg.InitialDirectory = UserSettings.UserBase & "\Queries\Mine"
                        sql_dlg.RestoreDirectory = True
                        If sql_dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                            Try
                                ' The query text is written as-is, replacing any file of the same
                                ' name.
                                Dim txt As TextWriter = New StreamWriter(sql_dlg.FileName)
                                txt.Write(m_CurrentReport)
                                txt.Close()
                            Catch ex As Exception
                                Trace.WriteLine("frmMain.Cmds Err " & ex.Message)
                                Dim msg As New frmShowMessage
                                msg.Text = "Failed to save"
                                msg.Message = ex.Message
                                msg.ShowDialog(Me)
                            End Try
                            ' After the save dialog returns OK, the tree is refreshed with the
                            ' user's query folder selected, even if the write failed. A saved file
                            ' therefore shows up in the list.
                            m_NodeToSelectOnTreeRefresh = UltraTree1.GetNodeByKey("MSQLMine")
                            Call TreeRefresh()
                        End If
                    End If

                Case "ID_ReQuery"
                    Dim nodeKey As String = ""
                    Dim key2 As String = GetActiveNodeInfo(nodeKey, Nothing)
                    If key2 Is Nothing Then
                        Exit Sub
                    End If
                    ' The easy-builder node has no stored query of its own, so its last SQL is run
                    ' again with the second argument False. Every other node is re-run by
                    ' re-selecting it through TreeSelect.
                    If key2 = "M" AndAlso nodeKey = "EasyBuilderQuery" Then
                        RunQuery(m_CurrentReport, False, True)
                    Else
                        TreeSelect()
                    End If

                Case "ID_RefreshDictionary"
                    Dim frm As New frmRefreshDictionary
                    ' The refresh dialog does the work against m_db. The tree is rebuilt whatever
                    ' button closed it.
                    frm.db = m_db
                    frm.ShowDialog(Me)
                    Call TreeRefresh()

                Case "ID_LoadResolveFile"
                    ' The dictionary is cleared first, and the file dialog opens only if
                    ' ClearSoftwareDictionary returns True. Cancelling the file dialog does not
                    ' restore the cleared records.
                    If Utils.ClearSoftwareDictionary(m_db) Then
                        Dim load_dlg As New OpenFileDialog
                        load_dlg.Title = "Select resolve file to Load"
                        load_dlg.Filter = "txt files (*.xml)|*.xml|All files (*.*)|*.*"
                        load_dlg.FilterIndex = 1
                        load_dlg.CheckFileExists = True
                        load_dlg.RestoreDirectory = True
                        If load_dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                            m_frmResolveSoftware.LoadResolveFile(load_dlg.FileName)
                            ' A half-second pause separates loading the resolve file from showing
                            ' the resolver dialog.
                            Thread.Sleep(500)
                            m_frmResolveSoftware.ShowDialog(Me)
                        End If
                    End If

                Case "ID_ClearSoftwareDictionary"
                    ' The result of the clear is not checked. The tree is refreshed either way to
                    ' show the current dictionary.
                    Utils.ClearSoftwareDictionary(m_db)
                    Call TreeRefresh()

                Case "ID_ClearFailedAssetList"
                    ' The failed list is reached through frmAuditAssets and emptied before the
                    ' confirmation is shown.
                    frmAuditAssets.FailedAssetList.Clear()
                    Dim msg As New frmShowMessage
                    msg.Text = "Local network audit"
                    msg.Message = "Failed asset list has been cleared"
                    msg.ShowDialog(Me)
                    Call TreeRefresh()

                Case "ID_Licence"
                    Dim dlgLicence As New frmLicence
                    If dlgLicence.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        ' A newly accepted licence is applied, the window title is reset to
                        ' DefaultReportHeader, and the About box is opened by a chained Cmds call.
                        SetLicenceDetails()
                        Me.Text = DefaultReportHeader
                        Cmds("ID_About")
                    End If

                Case "ID_ChangeFieldLabels"
                    m_frmTableFieldMapper.MainGridColor = m_MainColor
                    m_frmTableFieldMapper.AltGridColor = m_AltColor
                    m_frmTableFieldMapper.ShowDialog(Me)
                    ' After the mapper closes, the column map is rebuilt and the current query
                    ' re-run, so the grid headers show the new labels whatever the dialog result.
                    CreateTableColumnMap()
                    RunQuery(m_CurrentReport, False, True)

                Case "ID_ExportToInv"
                    Dim dlg As New FolderBrowserDialog
                    ' The folder browser is rooted at the desktop. The export form receives the
                    ' chosen folder and the shared database.
                    dlg.RootFolder = Environment.SpecialFolder.Desktop
                    dlg.Description = "Select location to create INV files"
                    If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        Dim dlgExportData As New frmExportAssetData
                        dlgExportData.ExportPath = dlg.SelectedPath
                        dlgExportData.db = m_db
                        dlgExportData.ShowDialog(Me)
                    End If

                Case "ID_AddIdentifying"
                    Dim f As New frmIdentifying
                    f.db = m_db
                    f.MainGridColor = m_MainColor
                    f.AltGridColor = m_AltColor
                    ' Adding identifying and non-identifying entries share frmIdentifying and
                    ' differ only in this flag. On OK the dictionary is refreshed and then the
                    ' tree.
                    f.Identifying = True
                    f.ShowDialog(Me)
                    If f.DialogResult = Windows.Forms.DialogResult.OK Then
                        Dim frm As New frmRefreshDictionary
                        frm.db = m_db
                        frm.ShowDialog(Me)
                        Call TreeRefresh()
                    End If

                Case "ID_AddNonIdentifying"
                    Dim f As New frmIdentifying
                    f.db = m_db
                    f.MainGridColor = m_MainColor
                    f.AltGridColor = m_AltColor
                    f.Identifying = False
                    f.ShowDialog(Me)
                    If f.DialogResult = Windows.Forms.DialogResult.OK Then
                        Dim frm As New frmRefreshDictionary
                        frm.db = m_db
                        frm.ShowDialog(Me)
                        Call TreeRefresh()
                    End If

                Case "ID_DeleteIdentifying"
                    Dim f As New frmDeleteSoftwareDictionaryRecord
                    f.db = m_db
                    f.MainGridColor = m_MainColor
                    f.AltGridColor = m_AltColor
                    ' Deleting identifying and non-identifying entries share one form and differ
                    ' only in this flag. Only the tree is refreshed after OK.
                    f.Identifying = True
                    f.ShowDialog(Me)
                    If f.DialogResult = Windows.Forms.DialogResult.OK Then
                        Call TreeRefresh()
                    End If

                Case "ID_DeleteIdentifyingAID"
                    Try
                        ' The AID comes from the Tag of swdictPopup through an implicit conversion
                        ' allowed by Option Strict Off. A Tag that cannot become an Integer
                        ' throws, and the Catch traces it without deleting anything.
                        Dim AID As Integer = swdictPopup.Tag
                        Trace.WriteLine("frmMain.Cmds Delete Identifying AID = " & CStr(AID))
                        Utils.DeleteSWPackage(m_db, AID)
                        Call TreeRefresh()
                    Catch ex As Exception
                        Trace.WriteLine("frmMain.Cmds Failed to find active node")
                    End Try

                Case "ID_DeleteNonIdentifying"
                    Dim f As New frmDeleteSoftwareDictionaryRecord
                    f.db = m_db
                    f.MainGridColor = m_MainColor
                    f.AltGridColor = m_AltColor
                    f.Identifying = False
                    f.ShowDialog(Me)
                    If f.DialogResult = Windows.Forms.DialogResult.OK Then
                        Call TreeRefresh()
                    End If

                Case "ID_TrackAssetChanges"
                    Dim frmAddChanges As New frmChanges
                    frmAddChanges.db = m_db
                    frmAddChanges.MainGridColor = m_MainColor
                    frmAddChanges.AltGridColor = m_AltColor
                    frmAddChanges.ShowDialog(Me)

                Case "ID_ClearImportHistory"
                    Dim frmClear As New frmClearEntries
                    ' The dialog starts from the last saved choices. They are saved back only on
                    ' OK and before the delete is issued.
                    frmClear.ClearAll = UserSettings.Import_ClearAll
                    frmClear.NumDays = UserSettings.Import_ClearNumDays
                    frmClear.Text = "Clear Import History"
                    frmClear.ShowDialog(Me)
                    If frmClear.DialogResult = Windows.Forms.DialogResult.OK Then
                        UserSettings.Import_ClearAll = frmClear.ClearAll
                        UserSettings.Import_ClearNumDays = frmClear.NumDays
                        Dim sql As String = "DELETE FROM ImportHistory "
                        Dim dt As Date
                        ' Without ClearAll only older rows go. With NumDays 30, the cutoff is now
                        ' minus 30 days and only rows imported before it are deleted.
                        ' SQLDateFormat writes the date in the form m_db's database needs.
                        If Not frmClear.ClearAll Then
                            dt = Date.Now
                            dt = dt.AddDays(-frmClear.NumDays)
                            sql &= "WHERE ImportDateTime < " & SQLDateFormat(m_db, dt)
                        End If
                        ' The delete is handed to ExecuteNonQuery with the window handle and the
                        ' SQLCmdComplete callback. The tag "ClearImportHistory" identifies which
                        ' command completed.
                        m_db.ExecuteNonQuery(m_hWnd, sql, AddressOf SQLCmdComplete, "ClearImportHistory", Nothing, Nothing, Nothing, Nothing)
                    End If

                Case "ID_ClearChangeHistory"
                    Dim frmClear As New frmClearEntries
                    frmClear.ClearAll = UserSettings.Changes_ClearAll
                    frmClear.NumDays = UserSettings.Changes_ClearNumDays
                    frmClear.Text = "Clear Changes History"
                    frmClear.ShowDialog(Me)
                    If frmClear.DialogResult = Windows.Forms.DialogResult.OK Then
                        UserSettings.Changes_ClearAll = frmClear.ClearAll
                        UserSettings.Changes_ClearNumDays = frmClear.NumDays
                        ' Same scheme as ID_ClearImportHistory, applied to the Changes table by
                        ' ChangedDate with its own saved settings and callback tag.
                        Dim sql As String = "DELETE FROM Changes "
                        Dim dt As Date
                        If Not frmClear.ClearAll Then
                            dt = Date.Now
                            dt = dt.AddDays(-frmClear.NumDays)
                            sql &= "WHERE ChangedDate < " & SQLDateFormat(m_db, dt)
                        End If
                        m_db.ExecuteNonQuery(m_hWnd, sql, AddressOf SQLCmdComplete, "ClearChangeHistory", Nothing, Nothing, Nothing, Nothing)
                    End If

                Case "ID_HtmlView"
                    ' The flag set by ID_AddGeneralEquipment absorbs exactly one toggle. It is
                    ' cleared here so the next real toggle switches the view through GridOrHtml.
                    If m_IgnoreHtmlViewChange Then
                        m_IgnoreHtmlViewChange = False
                    Else
                        GridOrHtml(True)
                    End If
                Case "ID_MSAccess"
                    ' The external program is launched only when its path is configured and the
                    ' open database is Jet. The database path is wrapped in double quotes so a
                    ' path with spaces stays one argument; the program path is the file to start.
                    If m_MSAccessPath.Length > 0 AndAlso m_db.IsJet Then
                        Dim i As New ProcessStartInfo
                        Dim p As Process
                        Trace.WriteLine("frmMain.Cmds AccessPath '" & m_MSAccessPath & "'")
                        Trace.WriteLine("frmMain.Cmds JetPath '" & m_db.JetPath & "'")
                        i.FileName = m_MSAccessPath
                        i.Arguments = """" & m_db.JetPath & """"
                        i.CreateNoWindow = True
                        i.ErrorDialog = False
                        p = Process.Start(i)
                    End If

                Case "ID_galnoFenHelp"
                    ' Both help commands open UserSettings.HelpFileName: the first at its default
                    ' page, the second at its index.
                    Windows.Forms.Help.ShowHelp(Me, UserSettings.HelpFileName)
                Case "ID_ContentsAndIndex"
                    Windows.Forms.Help.ShowHelpIndex(Me, UserSettings.HelpFileName)

                Case "ID_AuditViaIpAddress"
                    Dim dlg As New frmAuditViaIPAddress
                    dlg.ShowDialog(Me)
                    If dlg.DialogResult = Windows.Forms.DialogResult.OK Then
                        ' The typed IP address itself is the identifier passed to AuditAsset. The
                        ' returned node is reselected after the refresh.
                        m_AssetNodeToSelectOnTreeRefresh = AuditAsset(dlg.txtIPAddress.Text)
                        Call TreeRefresh()
                    End If

                Case "ID_RemoteAuditRegistryKeys"
                    Dim frm As New frmRegistryKeys
                    frm.MainGridColor = m_MainColor
                    frm.AltGridColor = m_AltColor
                    frm.db = m_db
                    frm.ShowDialog()
                    If frm.DialogResult = Windows.Forms.DialogResult.OK Then
                        ' On OK the list of registry keys to collect is rebuilt from the database.
                        m_RegKeyToCollect = UpdateRegKeyToCollect()
                    End If

                Case "ID_AddSoftwareLicense", "ID_EditAddSoftwareLicense"
                    Dim frm As New frmSoftwareLicense
                    ' ActiveNode is read without a check, so with no active node this throws and
                    ' the outer handler logs it. A node with a Tag is passed to the form as the
                    ' referring node.
                    Dim nodeTag As Object = UltraTree1.ActiveNode.Tag
                    If nodeTag IsNot Nothing Then
                        Trace.WriteLine("frmMain.Cmds Tag not set!")
                        frm.ReferingTreeNode = UltraTree1.ActiveNode
                    End If

                    frm.db = m_db
                    ' Both keys open the licence form in Add mode with the main tree and the asset
                    ' table. The licence records are rebuilt only when the form reports a change.
                    frm.EditMode = frmSoftwareLicense.eMode.Add
                    frm.MainTree = UltraTree1
                    frm.Assets = m_dtTreeAsset
                    frm.ShowDialog(Me)
                    If frm.ModificationMade Then
                        RebuildSoftwareLicenseRecords(True)
                    End If

                Case "ID_DeleteSoftwareLicense", "ID_EditDeleteSoftwareLicense"
                    Dim id As Integer = -1
                    ' When the licence popup set a Tag, that single licence is deleted after a Yes
                    ' confirmation. Any other answer stops here.
                    If swLicensePopup.Tag IsNot Nothing Then
                        Dim frmResult As New frmYesNo
                        frmResult.Text = "Delete Record"
                        frmResult.Message = "You are about to PERMANENTLY delete this software license. Are you sure?"
                        frmResult.ShowDialog(Me)
                        If frmResult.DialogResult <> Windows.Forms.DialogResult.Yes Then
                            Exit Sub
                        End If
                        Try
                            id = swLicensePopup.Tag
                        Catch ex As Exception
                        Finally
                            ' The Tag is cleared in the Finally, so a later command from the menu
                            ' cannot reuse a stale id. A failed conversion leaves id at -1 and
                            ' falls through to the selection dialog.
                            swLicensePopup.Tag = Nothing   ' clean up!
                        End Try
                    End If
                    If id <> -1 Then
                        ' Detail rows are removed before the licence row that owns them, so no
                        ' details are left pointing at a missing LicID.
                        m_db.ExecuteNonQuery("DELETE FROM LicenseMapperDetails WHERE LicID = " & id)
                        m_db.ExecuteNonQuery("DELETE FROM LicenseMapper WHERE LicID = " & id)
                        RebuildSoftwareLicenseRecords(True)
                        Exit Sub
                    End If
                    ' Without a popup id, the user picks licences in Delete mode, and the records
                    ' are rebuilt only if the dialog made changes.
                    Dim dlg As New frmSelectSoftwareLicense
                    dlg.db = m_db
                    dlg.EditMode = frmSelectSoftwareLicense.eMode.Delete
                    dlg.ShowDialog(Me)
                    If dlg.ModificationsMade Then
                        RebuildSoftwareLicenseRecords(True)
                    End If

                Case "ID_ModifySoftwareLicense", "ID_EditModifySoftwareLicense"
                    Dim id As Integer = -1
                    If swLicensePopup.Tag IsNot Nothing Then
                        Try
                            ' The popup id is taken and the Tag cleared exactly as in the delete
                            ' command, but without a confirmation.
                            id = swLicensePopup.Tag
                        Catch ex As Exception
                        Finally
                            swLicensePopup.Tag = Nothing     ' clean up!
                        End Try
                    End If

                    ' RecordsModified gathers changes across every pass of the loop below, so the
                    ' licence records are rebuilt once at the end instead of after each edit.
                    Dim RecordsModified As Boolean = False

TryAgainDude:
                    ' A fresh licence form is created on each pass. LicID starts from the popup
                    ' id, or -1 when there is none.
                    Dim frm As New frmSoftwareLicense
                    frm.db = m_db
                    frm.LicID = id
                    ' With no popup id, the user picks a licence each pass. Cancelling the picker
                    ' jumps to ByeBye and ends the loop.
                    If id = -1 Then
                        Dim dlg As New frmSelectSoftwareLicense
                        dlg.db = m_db
                        dlg.EditMode = frmSelectSoftwareLicense.eMode.Modify
                        dlg.ShowDialog(Me)
                        If dlg.DialogResult = Windows.Forms.DialogResult.OK Then
                            frm.LicID = dlg.LicID
                            Application.DoEvents()
                        Else
                            GoTo ByeBye
                        End If
                    End If

                    If frm.LicID <> -1 Then
                        frm.EditMode = frmSoftwareLicense.eMode.Modify
                        frm.MainTree = UltraTree1
                        frm.Assets = m_dtTreeAsset
                        frm.ShowDialog(Me)
                        If frm.ModificationMade Then
                            RecordsModified = True
                        End If
                    End If

                    ' A popup id edits once and stops. Without one, the command returns to the
                    ' picker after each edit, so several licences can be changed in one go until
                    ' the user cancels.
                    If id = -1 Then
                        GoTo TryAgainDude
                    End If

ByeBye:
                    ' The rebuild runs once, and only if at least one edit reported a change.
                    If RecordsModified Then
                        RebuildSoftwareLicenseRecords(True)
                    End If

                Case "ID_WMIBrowser"
                    Dim frm As New frmWMIBrowser
                    frm.ShowDialog()

                Case "ID_Search"
                    SearchAssetTree()

                Case "ID_ClearSearch"
                    ClearAssetTreeSearch(True)

                Case "ID_CreateNewGroup"
                    CreateNewGroup()

                Case "ID_AuditGroup"
                    ' ActiveNode is cast implicitly to NodeUserGroup. Any other node type throws
                    ' InvalidCastException, which the outer handler logs. The same holds for the
                    ' rename, delete and add-to-group commands below.
                    Dim node As NodeUserGroup = UltraTree1.ActiveNode
                    AuditGroupAssets(node.GroupID)

                Case "ID_Rename"
                    Dim node As NodeUserGroup = UltraTree1.ActiveNode
                    RenameGroup(node.GroupID)

                Case "ID_DeleteGroup"
                    Dim node As NodeUserGroup = UltraTree1.ActiveNode
                    DeleteGroup(node.GroupID)

                Case "ID_AddAssetsToGroup"
                    Dim node As NodeUserGroup = UltraTree1.ActiveNode
                    ' The group node reloads its contents only when the properties dialog returns
                    ' OK.
                    If LoadGroupProperties(node.GroupID) = Windows.Forms.DialogResult.OK Then
                        node.Load()
                    End If

                Case "ID_AssignToGroup"
                    Dim fag As New frmAssignToGroup
                    ' The active node's Tag text minus its first character is the identifier
                    ' passed to LoadGroups. For example, a Tag of "X17" passes "17".
                    fag.LoadGroups(m_db, UltraTree1.ActiveNode.Tag.ToString.Substring(1))
                    Dim dr As Windows.Forms.DialogResult
                    dr = fag.ShowDialog(Me)
                    If dr = Windows.Forms.DialogResult.OK Then
                        ' On OK the group root keyed "UMyGroups" is refreshed so the new
                        ' memberships appear.
                        Dim node_mygroups As NodeMyGroups = UltraTree1.Nodes("UMyGroups")
                        node_mygroups.Refresh()
                    End If

                Case "ID_DeleteFromGroupOnly"
                    ' The active node must be a NodeComputerAsset. Its own Delete handles the
                    ' removal.
                    Dim node As NodeComputerAsset = UltraTree1.ActiveNode
                    node.Delete()

                Case "ID_DeleteFromAllGroupsDatabase"
                    ' Like ID_AssetDelete, this deletes the asset whose key the database popup
                    ' stored in its Tag.
                    Dim nodeKey As String = dbPopup.Tag
                    DeleteAsset(nodeKey)

                Case Else
                    ' Saved queries appear as tools whose keys start with "ID_SQLStandard." or
                    ' "ID_SQLMine.". Only ButtonTool instances run, so submenu headers with the
                    ' same prefix are skipped. The query to run is kept in the tool's Tag, and an
                    ' empty Tag does nothing.
                    If Key.StartsWith("ID_SQLStandard.") Or Key.StartsWith("ID_SQLMine.") Then
                        Dim tb As Infragistics.Win.UltraWinToolbars.ToolBase = UltraToolbarsManager1.Tools(Key)
                        If tb.GetType.Name = "ButtonTool" Then
                            Dim query As String = tb.Tag
                            If query IsNot Nothing AndAlso query.Length > 0 Then
                                LoadAndRunSQLQuery(query, True)
                            End If
                        End If
                    Else
                        ' Keys with no case and no query prefix are only traced, so a tool added
                        ' without a matching case does nothing visible.
                        Trace.WriteLine("frmMain.Cmds tool key unknown '" & Key & "'")
                    End If
            End Select
        Catch ex As Exception
            ' Every uncaught failure from any command ends here and is logged under this method's
            ' name, with False as the third argument.
            LogError("frmMain.Cmds", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Asks for the new database in the open dialog in create mode, opened on the SQL server tab
    ''' when UseInitalDBType is set and the setup wizard chose SQL Server. The create dialog then
    ''' builds the schema; only when it succeeds is the new connection stored and used, as ID_Open
    ''' does, and True returned. A failure shows the create dialog's Result.
    ''' </summary>
    Private Function CreateNewDataBase(ByVal FirstTime As Boolean, ByVal UseInitalDBType As Boolean) As Boolean
        Trace.WriteLine("frmMain.CreateNewDataBase " & FirstTime & " " & UseInitalDBType)
        Dim Created As Boolean = False
        Try
            Dim dlg As New frmOpenDatabase
            dlg.InitialDirectory = UserSettings.UserBase & "\" & UserSettings.DatabasesFolder
            dlg.CreateDB = True
            If UseInitalDBType AndAlso m_InitalDBType = "SQLSERVER" Then dlg.DBTypeSelected = frmOpenDatabase.dbType.SQL
            If dlg.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Try

            ' As in ID_Open, the stored ConnectionString carries the SQL password through
            ' EnDeCrypt, while the create dialog connects with the password as entered.
            Dim ConnectionString As String = Nothing
            Dim frmDBCreate As New frmCreateDataBase
            frmDBCreate.FirstTime = FirstTime
            frmDBCreate.DBTypeToCreate = CreateDatabase.DB_Type.MSQL
            frmDBCreate.JetFileName = ""
            Select Case dlg.DBTypeSelected
                Case frmOpenDatabase.dbType.Jet
                    ' A bare file name goes in the databases folder, as in ID_Open.
                    Dim jf As String = dlg.JetFileName
                    If Path.GetDirectoryName(jf) = "" Then jf = UserSettings.UserBase & "\" & UserSettings.DatabasesFolder & "\" & jf
                    ConnectionString = "Provider='Microsoft.Jet.OLEDB.4.0';Data Source='" & jf.Replace("'", "''") & "';User ID=Admin;Password=;"
                    frmDBCreate.DBTypeToCreate = CreateDatabase.DB_Type.Jet
                    frmDBCreate.JetFileName = jf
                    frmDBCreate.Connection = ConnectionString
                Case frmOpenDatabase.dbType.SQL
                    ConnectionString = "Provider='SQLOLEDB';Data Source='" & dlg.SQLServerName.Replace("'", "''") & "';Initial Catalog='" & dlg.SQLDatabaseName.Replace("'", "''") & "';"
                    If dlg.SQLSecurityToUse = frmOpenDatabase.SQLSecurityMode.Integrated Then
                        ConnectionString &= "integrated security=SSPI;"
                        frmDBCreate.Connection = ConnectionString
                    Else
                        ConnectionString &= "user id='" & dlg.SQLUserName.Replace("'", "''") & "';"
                        frmDBCreate.Connection = ConnectionString & "password=" & dlg.SQLPassword & ";"
                        ConnectionString &= "password=" & EnDeCrypt(dlg.SQLPassword) & ";"
                    End If
                Case frmOpenDatabase.dbType.MSDE
                    ConnectionString = "Provider='SQLOLEDB';Data Source='" & SystemInformation.ComputerName & "\galnoFen';Initial Catalog='GALNOFENSQL';user id=sa;"
                    frmDBCreate.Connection = ConnectionString & "password=<sa-password>;"
                    ConnectionString &= "password=" & EnDeCrypt("<sa-password>") & ";"
            End Select

            If frmDBCreate.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                UserSettings.DataBaseConnection = ConnectionString
                m_db.ConnectionString = ConnectionString
                m_frmInventoryUpdate.DataBaseConnection = ConnectionString
                m_frmAuditAssets.DataBaseConnection = ConnectionString
                UpdateDBConnection()
                Created = True
            Else
                Dim msg As New frmShowMessage
                msg.Text = "Create database"
                msg.Message = frmDBCreate.Result
                msg.ShowDialog(Me)
            End If
        Catch ex As Exception
            LogError("frmMain.CreateNewDataBase", ex, False)
        End Try
        Trace.WriteLine("frmMain.CreateNewDataBase Complete " & Created)
        Return Created
    End Function
End Class
