Imports System.Data.SqlClient
Imports AuditConsole.CommonRoutines
Imports System.Xml
Imports Infragistics.Win.UltraWinToolbars
Imports System.Reflection
Imports System.Security.Permissions
Imports System.DirectoryServices
Imports System.Runtime.InteropServices
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the platform part of the tree from m_dtTreeAsset in two passes, with group nodes
    ''' first so that assets can find them. It then refreshes the captions and selection, reloads
    ''' the query folders when flagged, shares the registry key table and refreshes or creates the
    ''' My groups node.
    ''' </summary>
    Private Sub TreeDoRefresh()
        ' Per-type running count used to make node keys unique; because this local hides the
        ' Convert class, Convert.ToString below is the Integer's own ToString.
        Dim Convert As Integer
        Try
            Dim AssetID As String
            Dim AssetType As String
            Dim sAssetWorkGroup As String
            Dim i As Integer
            Dim j As Integer
            Dim dr As DataRow
            Dim SelectedRows As DataRow()
            Dim AssetTypeNo As String
            Dim NodePrefix As String = Nothing
            Dim nNewNode As Infragistics.Win.UltraWinTree.UltraTreeNode
            Dim cNewNode As Infragistics.Win.UltraWinTree.UltraTreeNode
            Dim cWin32Workgroup As Hashtable
            Dim cLinuxWorkgroup As Hashtable
            Dim cMacWorkgroup As Hashtable
            Dim cWorkgroup As Hashtable
            Dim Position As Integer
            Dim PositionLast As Integer
            Dim AssetNumber As Integer
            Dim ProblemCount As Integer
            Dim MapDisplayName As String
            Dim MapAssetType As String
            Dim AssetWorkGroup As String
            Dim ComputerCount As Integer
            Dim MacCount As Integer
            Dim LinuxCount As Integer
            Dim nMyGroup As NodeMyGroups

            ComputerCount = 0
            MacCount = 0
            LinuxCount = 0

            AssetTypeNo = ""
            ' With no asset table, Exit Try skips the rebuild, but Finally still clears the
            ' selection targets and the status update after End Try still runs.
            If (m_dtTreeAsset Is Nothing) Then
                Trace.WriteLine("frmMain.TreeDoRefresh dtTreeAsset is nothing !!")
                Exit Try
            End If
            Trace.WriteLine("frmMain.TreeDoRefresh Number of assets " & m_dtTreeAsset.Rows.Count)
            SetLicenceDetails()
            ' record Version / Edition
            Text = DefaultReportHeader ' sets form title and sets report footer
            nNodeComp.Text = "Computer records ( " & UpdateAssetTotal(m_db) & " )"

            Trace.WriteLine("frmMain.TreeDoRefresh Total assets in database " & CurrentAssetTotal & " of " & TotalAssetsAllowed)

            cWin32Workgroup = New Hashtable
            cLinuxWorkgroup = New Hashtable
            cMacWorkgroup = New Hashtable
            ' cycle through each asset , see if we need to add a domain / workgroup entry
            cWorkgroup = Nothing
            ' The first pass only creates workgroup or domain nodes: a name with exactly one
            ' backslash, such as "OFFICE\PC1", yields a group "OFFICE" under its platform root,
            ' added once per platform through that platform's hashtable.
            For Each dr In m_dtTreeAsset.Rows
                If (dr.IsNull("AssetID")) Then
                    AssetID = ""
                Else
                    AssetID = dr("AssetID")
                End If
                If (dr.IsNull("AssetType")) Then
                    AssetType = ""
                Else
                    AssetType = dr("AssetType")
                End If

                nNewNode = Nothing
                ' The type match ignores case; any other type leaves nNewNode Nothing, so the row
                ' is skipped even though cWorkgroup and NodePrefix keep the previous row's values.
                Select Case AssetType.ToLower
                    Case "win32"
                        cWorkgroup = cWin32Workgroup
                        nNewNode = rNodeWin32
                        NodePrefix = "1.0."
                        ComputerCount = ComputerCount + 1
                        ' The counter rises for every asset of the type, not just grouped ones, so
                        ' group keys such as "1.0.3" are unique but not consecutive.
                        Convert = ComputerCount
                    Case "linux"
                        cWorkgroup = cLinuxWorkgroup
                        nNewNode = rNodeLinux
                        NodePrefix = "1.1."
                        LinuxCount = LinuxCount + 1
                        Convert = LinuxCount
                    Case "mac"
                        cWorkgroup = cMacWorkgroup
                        nNewNode = rNodeMac
                        NodePrefix = "1.2."
                        MacCount = MacCount + 1
                        Convert = MacCount
                End Select
                If ((nNewNode IsNot Nothing) AndAlso (AssetID.Length > 0)) Then
                    Position = AssetID.IndexOf("\")
                    If (Position >= 0) Then
                        ' workgroup / domain included in the title
                        PositionLast = AssetID.LastIndexOf("\")
                        ' Names with two or more backslashes, such as "A\B\C", get no group and
                        ' later go under the platform root under their full name.
                        If (Position = PositionLast) Then
                            ' only one \
                            sAssetWorkGroup = AssetID.Substring(0, Position)
                            If (cWorkgroup.ContainsKey(sAssetWorkGroup) = False) Then
                                cNewNode = nNewNode.Nodes.Add(NodePrefix & Convert.ToString, sAssetWorkGroup)
                                cNewNode.Tag = "MWorkGroupDomain"
                                cWorkgroup.Add(sAssetWorkGroup, cNewNode)
                            End If
                        End If
                    End If
                End If
            Next

            ' for the win32 top level work out the tree position under the workgroup
            ' remove the domain  / workgroup
            ComputerCount = 0
            ' Counters restart for the second pass, whose prefixes 1.3. to 1.5. keep asset keys
            ' apart from the group keys made above.
            LinuxCount = 0
            MacCount = 0
            ' The second pass adds one node per asset; the group part is cut from the caption only
            ' when exactly one backslash is present, so "OFFICE\PC1" shows as "PC1" under the
            ' OFFICE node.
            For i = 0 To m_dtTreeAsset.Rows.Count - 1
                ' Expects non-null values in the first four columns, where the first pass allowed
                ' null AssetID and AssetType.
                AssetID = m_dtTreeAsset.Rows(i)(0)
                AssetType = CStr(m_dtTreeAsset.Rows(i)(1)).ToLower
                AssetNumber = CInt(m_dtTreeAsset.Rows(i)(2))   ' asset ID
                ProblemCount = CInt(m_dtTreeAsset.Rows(i)(3))   ' number of problems
                sAssetWorkGroup = ""

                Trace.WriteLine("frmMain.TreeDoRefresh " & AssetNumber & " '" & AssetType & "' '" & AssetID & "'")

                Position = AssetID.IndexOf("\")
                If (Position >= 0) Then
                    ' workgroup / domain included in the title
                    PositionLast = AssetID.LastIndexOf("\")
                    If (Position = PositionLast) Then
                        ' only one \
                        sAssetWorkGroup = AssetID.Substring(0, Position)
                        AssetID = AssetID.Substring(Position + 1)
                    End If
                End If

                Select Case AssetType
                    Case "win32"
                        nNewNode = rNodeWin32
                        ' Falls back to the platform root when the first pass registered no node
                        ' for this group.
                        If ((sAssetWorkGroup.Length > 0) AndAlso (cWin32Workgroup.Contains(sAssetWorkGroup))) Then
                            nNewNode = cWin32Workgroup(sAssetWorkGroup)
                        End If
                        NodePrefix = "1.3."
                        ComputerCount = ComputerCount + 1
                        Convert = ComputerCount
                        AssetTypeNo = "B"
                    Case "mac"
                        nNewNode = rNodeMac
                        If ((sAssetWorkGroup.Length > 0) AndAlso (cMacWorkgroup.Contains(sAssetWorkGroup))) Then
                            nNewNode = cMacWorkgroup(sAssetWorkGroup)
                        End If
                        NodePrefix = "1.4."
                        MacCount = MacCount + 1
                        Convert = MacCount
                        AssetTypeNo = "m"
                    Case "linux"
                        nNewNode = rNodeLinux
                        ' only add to the workgroup node if another node exists with the same workgroup identifier
                        If ((sAssetWorkGroup.Length > 0) AndAlso (cLinuxWorkgroup.Contains(sAssetWorkGroup))) Then
                            nNewNode = cLinuxWorkgroup(sAssetWorkGroup)
                        End If
                        NodePrefix = "1.5."
                        LinuxCount = LinuxCount + 1
                        Convert = LinuxCount
                        AssetTypeNo = "l"
                    ' Rows of any other type get neither an asset node nor category folders.
                    Case Else
                        nNewNode = Nothing
                        NodePrefix = ""
                        Convert = 0
                        AssetTypeNo = ""
                End Select
                If (nNewNode IsNot Nothing) Then
                    nNewNode = nNewNode.Nodes.Add(NodePrefix & Convert.ToString, AssetID)
                    ' The tag is a type letter followed by the asset number, e.g. "B42" for
                    ' Windows asset 42, "m42" for Mac, "l42" for Linux.
                    nNewNode.Tag = AssetTypeNo & AssetNumber                    ' tagged by the unique asset number
                    ' The image index depends only on whether the problem count is above zero.
                    If (ProblemCount > 0) Then
                        nNewNode.Override.NodeAppearance.Image = 3
                    Else
                        nNewNode.Override.NodeAppearance.Image = 4
                    End If

                    ' add top level folders for each category 
                    For j = 0 To m_dtTreeAssetMap.Rows.Count - 1
                        MapDisplayName = m_dtTreeAssetMap.Rows(j)(0)       ' display name 
                        MapAssetType = CStr(m_dtTreeAssetMap.Rows(j)(1)).ToLower  ' convert to lower case for comparison
                        AssetWorkGroup = m_dtTreeAssetMap.Rows(j)(2)     ' actual table
                        ' The five listed tables never get folders, because their Case branches
                        ' are empty.
                        Select Case AssetWorkGroup
                            Case "Win32_AntispywareProduct"
                            Case "Win32_AntivirusProduct"
                            Case "Win32_FirewallProduct"
                            Case "Win32_WindowsFirewall"
                            Case "Win32_WindowsAutoUpdate"
                            Case Else
                                ' Show only relevant groups for the asset - using asset to table reference ( allowing common = all ) 
                                If ((MapAssetType = "common") Or (AssetType = MapAssetType)) Then
                                    cNewNode = nNewNode.Nodes.Add(NodePrefix & Convert.ToString & "." & j.ToString, MapDisplayName)
                                    ' The tag is a letter, the asset number and the table name,
                                    ' e.g. "W42,Win32_WindowsSecurity" for that table and "A42,"
                                    ' plus the table name for any other.
                                    If (AssetWorkGroup = "Win32_WindowsSecurity") Then
                                        cNewNode.Tag = "W" & AssetNumber & "," & AssetWorkGroup
                                    Else
                                        cNewNode.Tag = "A" & AssetNumber & "," & AssetWorkGroup
                                    End If
                                End If
                        End Select
                    Next
                End If
            Next

            ' These helpers run only after every asset node exists: column map, network status,
            ' then the general equipment node.
            CreateTableColumnMap()

            UpdateNetworkStatus()
            ' Generic network equipment node 
            BuildGeneralEquipmentNode()

            ' add record number to top level of asset
            rNodeWin32.Text = cWin32ComputerRecords
            ' The bracketed number counts table rows of that type, grouped assets included, while
            ' the test uses the root's direct children, which include group nodes.
            SelectedRows = m_dtTreeAsset.Select("AssetType='Win32'")
            If (rNodeWin32.Nodes.Count > 0) Then
                rNodeWin32.Text &= " ( " & SelectedRows.Length & " )"
            End If

            rNodeMac.Text = cMacComputerRecords
            SelectedRows = m_dtTreeAsset.Select("AssetType='Mac'")
            If (rNodeMac.Nodes.Count > 0) Then
                rNodeMac.Text &= " ( " & SelectedRows.Length & " )"
            End If

            rNodeLinux.Text = cLinuxComputerRecords
            SelectedRows = m_dtTreeAsset.Select("AssetType='Linux'")
            If (rNodeLinux.Nodes.Count > 0) Then
                rNodeLinux.Text &= " ( " & SelectedRows.Length & " )"
            End If

            ' refresh dictionary
            RefreshDictionary()

            ' An asset key goes through GoToAssetNode and falls back to the Computer records node
            ' if that fails; otherwise the stored node, or failing that the same fallback node, is
            ' activated.
            If ((m_AssetNodeToSelectOnTreeRefresh IsNot Nothing) AndAlso (m_AssetNodeToSelectOnTreeRefresh.Length > 0)) Then
                If (GoToAssetNode(m_AssetNodeToSelectOnTreeRefresh) = False) Then
                    UltraTree1.ActiveNode = nNodeComp
                    UltraTree1.ActiveNode.Selected = True
                    UltraTree1.ActiveNode.BringIntoView()
                End If
            Else
                If (m_NodeToSelectOnTreeRefresh Is Nothing = False) Then
                    Trace.WriteLine("frmMain.TreeDoRefresh Select Node '" & m_NodeToSelectOnTreeRefresh.Text & "'")
                    UltraTree1.ActiveNode = m_NodeToSelectOnTreeRefresh
                Else
                    UltraTree1.ActiveNode = nNodeComp
                End If
                UltraTree1.ActiveNode.Selected = True
                UltraTree1.ActiveNode.BringIntoView()
            End If

            ' License and operating system summaries are rebuilt on every refresh, unlike the
            ' query folders below.
            RebuildSoftwareLicenseRecords(False)
            OperatingSystems()

            ' only need to reload on server change
            If (m_RebuildStandardTree = True) Then
                ' reload standard queries
                m_RebuildStandardTree = False
                ' Clearing first keeps one node per file, since CreateSQLTree keys each node by
                ' its full path.
                nNodeStandard.Nodes.Clear()
                CreateSQLTree(nNodeStandard, UserSettings.AppBase & "\Queries\Standard", ".sql")
            End If

            If (m_RebuildMineTree = True) Then
                ' reload user queries
                m_RebuildMineTree = False
                nNodeMine.Nodes.Clear()
                CreateSQLTree(nNodeMine, UserSettings.UserBase & "\Queries\Mine", ".sql")
            End If

            ' Reloaded when either copy is missing, then assigned to the audit-assets form, which
            ' must already exist at this point.
            If ((m_RegKeyToCollect Is Nothing) OrElse (m_frmAuditAssets.RegKeyToCollect Is Nothing)) Then
                m_RegKeyToCollect = UpdateRegKeyToCollect() ' populate datatable with user assigned registry values
                m_frmAuditAssets.RegKeyToCollect = m_RegKeyToCollect
            End If

            Try
                ' An existing "UMyGroups" node is refreshed in place, otherwise one is created and
                ' loaded; a failure here is shown in a message box and does not abort the rest of
                ' the refresh.
                If (UltraTree1.Nodes.Exists("UMyGroups")) Then
                    nMyGroup = CType(UltraTree1.Nodes("UMyGroups"), NodeMyGroups)
                    nMyGroup.Refresh()
                Else
                    nMyGroup = New NodeMyGroups(m_db)
                    nMyGroup.Load()
                    UltraTree1.Nodes.Add(nMyGroup)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.StackTrace, ex.Message)
            End Try

        Catch Ex As Exception
            ' Rethrown after tracing, so the status update below runs only when the rebuild
            ' completes or is skipped for a missing table.
            Trace.WriteLine("frmMain.TreeDoRefresh Exception '" & Ex.Message & "'")
            Throw
        Finally
            ' Clearing here makes both selection targets apply to one refresh only.
            m_AssetNodeToSelectOnTreeRefresh = Nothing
            m_NodeToSelectOnTreeRefresh = Nothing
        End Try

        UpdateStatusBase(False)
        Trace.WriteLine("frmMain.TreeDoRefresh Complete")

    End Sub

    ' Build tree starting at rootNode in directory picking up .ext files
    Private Sub CreateSQLTree(ByRef rootNode As Infragistics.Win.UltraWinTree.UltraTreeNode, ByVal FilePath As String, ByVal FileExtension As String)
        Dim currentNode As Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim sFiles() As String
        Dim sEntry As String

        Try
            Trace.WriteLine("frmMain.CreateMenuTree Path " & FilePath)
            ' Files are listed before subfolders, and each subfolder recurses into itself. The
            ' extension test ignores case, so "Report.SQL" matches ".sql". Keys and tags are "q"
            ' plus the full path for files and "Q" plus the full path for folders.
            sFiles = Directory.GetFiles(FilePath)
            For Each sEntry In sFiles
                If (sEntry.ToUpper.EndsWith(FileExtension.ToUpper) = True) Then
                    currentNode = rootNode.Nodes.Add("q" & sEntry, Path.GetFileNameWithoutExtension(sEntry))
                    currentNode.Tag = "q" & sEntry
                End If
            Next
            sFiles = Directory.GetDirectories(FilePath)
            For Each sEntry In sFiles
                currentNode = rootNode.Nodes.Add("Q" & sEntry, Path.GetFileName(sEntry))
                currentNode.Tag = "Q" & sEntry
                CreateSQLTree(currentNode, sEntry, FileExtension)
            Next
        Catch Ex As Exception
            ' An error only ends the folder being read; the caller's loop goes on with its
            ' remaining entries, and an unreadable top folder leaves the root empty.
            LogError("frmMain.CreateMenuTree", Ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' Empties the popup menu Key and removes from the toolbars manager every query button and sub
    ''' menu that CreateMenuTree made for it (their keys start with Key and a "."), so that the menu
    ''' can be built again with the same keys.
    ''' </summary>
    Private Sub ClearPopupMenu(ByVal Key As String)
        Dim Popup As PopupMenuTool
        Dim Tool As ToolBase
        Dim ToolsToRemove As New ArrayList

        Try
            Trace.WriteLine("frmMain.ClearPopupMenu " & Key)
            Popup = CType(UltraToolbarsManager1.Tools(Key), PopupMenuTool)
            Popup.Tools.Clear()

            ' Collected first, as the collection must not change while it is walked.
            For Each Tool In UltraToolbarsManager1.Tools
                If Tool.Key.StartsWith(Key & ".") Then
                    ToolsToRemove.Add(Tool)
                End If
            Next
            For Each Tool In ToolsToRemove
                UltraToolbarsManager1.Tools.Remove(Tool)
            Next
        Catch Ex As Exception
            LogError("frmMain.ClearPopupMenu", Ex, False)
        End Try

    End Sub

    ' Build popup menu Key from directory FilePath picking up .ext files, one sub menu per directory
    Private Sub CreateMenuTree(ByVal Key As String, ByVal FilePath As String, ByVal Ext As String)
        Dim Popup As PopupMenuTool
        Dim SubPopup As PopupMenuTool
        Dim Button As ButtonTool
        Dim BaseKey As String
        Dim ToolKey As String
        Dim sFiles() As String
        Dim sEntry As String

        Try
            Trace.WriteLine("frmMain.CreateMenuTree Path " & FilePath)
            Popup = CType(UltraToolbarsManager1.Tools(Key), PopupMenuTool)
            ' Every tool of the menu, at any depth, is keyed by the menu's own key ("ID_SQLStandard"
            ' or "ID_SQLMine"), a "." and the full path, as Cmds and ClearPopupMenu expect. Files
            ' come before sub menus, as in CreateSQLTree, and the extension test ignores case.
            BaseKey = Key.Split("."c)(0)
            sFiles = Directory.GetFiles(FilePath)
            For Each sEntry In sFiles
                If (sEntry.ToUpper.EndsWith(Ext.ToUpper) = True) Then
                    ToolKey = BaseKey & "." & sEntry
                    Button = New ButtonTool(ToolKey)
                    Button.SharedProps.Caption = Path.GetFileNameWithoutExtension(sEntry)
                    ' Cmds runs the query file named in the Tag.
                    Button.Tag = sEntry
                    UltraToolbarsManager1.Tools.Add(Button)
                    Popup.Tools.Add(Button)
                End If
            Next
            sFiles = Directory.GetDirectories(FilePath)
            For Each sEntry In sFiles
                ToolKey = BaseKey & "." & sEntry
                SubPopup = New PopupMenuTool(ToolKey)
                SubPopup.SharedProps.Caption = Path.GetFileName(sEntry)
                SubPopup.AllowTearaway = False
                UltraToolbarsManager1.Tools.Add(SubPopup)
                Popup.Tools.Add(SubPopup)
                CreateMenuTree(ToolKey, sEntry, Ext)
            Next
        Catch Ex As Exception
            LogError("frmMain.CreateMenuTree", Ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' A standard query file or folder was created, changed or deleted. The watcher raises this on
    ''' a thread-pool thread, so the call is passed to the UI thread first. There the Standard menu
    ''' is flagged to be rebuilt when next opened, and the Standard tree branch is reloaded.
    ''' </summary>
    Private Sub OnSQLStandardChanged(ByVal sender As Object, ByVal e As FileSystemEventArgs)
        Try
            If Me.InvokeRequired Then
                ' BeginInvoke does not wait, so a busy UI thread does not hold up the watcher.
                Me.BeginInvoke(New FileSystemEventHandler(AddressOf OnSQLStandardChanged), New Object() {sender, e})
                Exit Sub
            End If
            Trace.WriteLine("frmMain.OnSQLStandardChanged " & e.ChangeType.ToString & " '" & e.FullPath & "'")

            m_RebuildStandardMenu = True
            m_RebuildStandardTree = False
            nNodeStandard.Nodes.Clear()
            CreateSQLTree(nNodeStandard, UserSettings.AppBase & "\Queries\Standard", ".sql")
        Catch ex As Exception
            Trace.WriteLine("frmMain.OnSQLStandardChanged Err " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A rename needs the same rebuild as any other change.
    ''' </summary>
    Private Sub OnSQLStandardRenamed(ByVal sender As Object, ByVal e As RenamedEventArgs)
        OnSQLStandardChanged(sender, e)
    End Sub

    ''' <summary>
    ''' As OnSQLStandardChanged, for the user's own queries: the Mine menu and tree branch.
    ''' </summary>
    Private Sub OnSQLMineChanged(ByVal sender As Object, ByVal e As FileSystemEventArgs)
        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New FileSystemEventHandler(AddressOf OnSQLMineChanged), New Object() {sender, e})
                Exit Sub
            End If
            Trace.WriteLine("frmMain.OnSQLMineChanged " & e.ChangeType.ToString & " '" & e.FullPath & "'")

            m_RebuildMineMenu = True
            m_RebuildMineTree = False
            nNodeMine.Nodes.Clear()
            CreateSQLTree(nNodeMine, UserSettings.UserBase & "\Queries\Mine", ".sql")
        Catch ex As Exception
            Trace.WriteLine("frmMain.OnSQLMineChanged Err " & ex.Message)
        End Try
    End Sub

    Private Sub OnSQLMineRenamed(ByVal sender As Object, ByVal e As RenamedEventArgs)
        OnSQLMineChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Maps a menu name to the view or report it opens; a report case leaves the Select when its
    ''' generator returns True and resets the background otherwise, and every path ends at
    ''' EndOfStuff.
    ''' </summary>
    Private Function ProcessTreeMenu(ByVal MenuName As String, ByVal Node As Infragistics.Win.UltraWinTree.UltraTreeNode) As Boolean
        Dim s As String

        Trace.WriteLine("frmMain.ProcessTreeMenu " & MenuName)
        Dim Assembly As System.Reflection.Assembly
        Try
            Assembly = Me.GetType().Module.Assembly()
            Select Case MenuName
                Case "LocalNetwork"
                    lblContextMessage.Text = "My network now displays a dynamic representation of attached computers. " &
                      "If this tree is empty/blank go Tools > Scan network or F12."
                    lblContextMessage.Visible = True
                    GoTo EndOfStuff   ' finished
                Case "EasyBuilderQuery"
                    ' Builder SQL longer than one character is wrapped in a query text with title
                    ' and SQL sections and passed to RunQuery; otherwise the builder is opened
                    ' through Cmds.
                    s = m_frmEasyBuilder.sql
                    If ((s IsNot Nothing) AndAlso (s.Length > 1)) Then
                        Dim MyQueryFile As String
                        MyQueryFile = "##TITLE#" & vbCrLf
                        MyQueryFile &= "Easy builder" & vbCrLf
                        MyQueryFile &= "##SQL#" & vbCrLf
                        MyQueryFile &= m_frmEasyBuilder.sql
                        ' user defined sql - must be run
                        RunQuery(MyQueryFile, True, True)
                    Else
                        Cmds("ID_EasyBuilder")
                    End If
                    GoTo EndOfStuff   ' finished
                Case "GeneralEquipmentRecords"
                    GeneralEquipment()
                    GoTo EndOfStuff   ' finished
                Case "SoftwareFileMatch"
                    If (GenSoftwareFileMatchReport()) Then Exit Select
                    SetDefaultBackGround() ' *** Default ***
                    GoTo EndOfStuff   ' finished
                Case "SoftwareRegistry"
                    If (GenSoftwareRegistryReport()) Then Exit Select
                    SetDefaultBackGround() ' *** Default ***
                    GoTo EndOfStuff   ' finished
                Case "ComputerRecords"
                    If (ComputerRecords(Node)) Then Exit Select
                    SetDefaultBackGround() ' *** Default ***
                    GoTo EndOfStuff   ' finished
                Case "Win32ComputerRecords"
                    If (Win32ComputerRecords(Node)) Then Exit Select
                    SetDefaultBackGround() ' *** Default ***
                    GoTo EndOfStuff   ' finished
                Case "MacComputerRecords"
                    If (MacComputerRecords(Node)) Then Exit Select
                    SetDefaultBackGround() ' *** Default ***
                    GoTo EndOfStuff   ' finished
                Case "LinuxComputerRecords"
                    If (LinuxComputerRecords(Node)) Then Exit Select
                    SetDefaultBackGround() ' *** Default ***
                    GoTo EndOfStuff   ' finished
                Case "OperatingSystems"
                    If (GenOperatingSystemSummaryReport()) Then Exit Select
                    SetDefaultBackGround() ' *** Default ***
                    GoTo EndOfStuff   ' finished
                Case "SoftwareLicenseRecords"
                    If (GenSoftwareLicenseReport(Nothing, Nothing)) Then Exit Select
                    SetDefaultBackGround() ' *** Default ***
                    GoTo EndOfStuff   ' finished
                Case "WorkGroupDomain"
                    ' Passes the active node's caption as the group name; workgroup nodes carry
                    ' the bare group name set in TreeDoRefresh.
                    If (GenWorkGroupReport(UltraTree1.ActiveNode.Text)) Then Exit Select
                    SetDefaultBackGround() ' *** Default ***
                    GoTo EndOfStuff   ' finished
                Case "SoftwareDictionaryRecords"
                    If (GenSoftwareDictReport()) Then Exit Select
                    SetDefaultBackGround() ' *** Default ***
                    GoTo EndOfStuff   ' finished
                Case Else
                    ' Unrecognised menu names only reset the background.
                    SetDefaultBackGround() ' *** Default ***
            End Select
        Catch Ex As Exception
            LogError("frmMain.ProcessTreeMenu", Ex, False)
        End Try

EndOfStuff:

    End Function

    ''' <summary>
    ''' Fills UserID and Password for SystemName and returns True when credentials were chosen; it
    ''' returns False on cancel or on an exception, which is logged.
    ''' </summary>
    Private Function ChooseLogon(ByRef SystemName As String, ByRef UserID As String, ByRef Password As String, ByVal UseLast As Boolean) As Boolean
        Dim Answer As DialogResult
        Dim fLogOn As frmLogon

        ChooseLogon = False
        Try
            ' The comparison drops leading backslashes and case, so "\\pc1" matches machine PC1;
            ' the local machine always gets empty credentials and no prompt.
            If (SystemName.ToUpper.TrimStart("\"c) = Environment.MachineName.ToUpper) Then
                UserID = ""
                Password = ""
            Else
                ' Reuses the remembered pair without a prompt, even if both are still empty.
                If (UseLast = True) Then
                    UserID = lastUserID
                    Password = lastPassword
                Else
                    ' The dialog is prefilled with the last pair; OK returns and remembers the new
                    ' values, while Cancel returns False and leaves the ByRef arguments untouched.
                    fLogOn = New frmLogon
                    fLogOn.txtUserID.Text = lastUserID
                    fLogOn.txtPassword.Text = lastPassword
                    fLogOn.lblRemoteSystem.Text = SystemName
                    Answer = fLogOn.ShowDialog(Me)
                    If (Answer = Windows.Forms.DialogResult.OK) Then
                        UserID = fLogOn.txtUserID.Text
                        Password = fLogOn.txtPassword.Text
                        lastUserID = fLogOn.txtUserID.Text
                        lastPassword = fLogOn.txtPassword.Text
                    Else
                        Exit Function ' Cancel
                    End If
                End If
            End If
            ChooseLogon = True
        Catch Ex As Exception
            LogError("frmMain.ChooseLogon", Ex, False)
        End Try

    End Function
    ''' <summary>
    ''' Hands the XML document and the main window handle to the load dialog and shows it modally;
    ''' the dialog result is not examined, so True means only that the dialog closed without an
    ''' exception.
    ''' </summary>
    Private Function LoadAsset(ByRef doc As System.Xml.XmlDocument, ByRef s As String) As Boolean
        Dim aLoadAsset As frmLoadAsset
        Dim Answer As DialogResult
        Dim bSucces As Boolean

        bSucces = False

        Try
            ' DoEvents lets pending messages run before and after the modal load dialog.
            Application.DoEvents()
            Trace.WriteLine("frmMain.LoadAsset XML Document -> Load to database")

            aLoadAsset = New frmLoadAsset
            aLoadAsset.Main_hWnd = m_hWnd
            aLoadAsset.DocToLoad = doc

            Answer = aLoadAsset.ShowDialog(Me)

            Trace.WriteLine("frmMain.LoadAsset Database load of Asset complete")

            Application.DoEvents()
            bSucces = True
        Catch Ex As Exception
            LogError("frmMain.LoadAsset", Ex, False)
            MessageBox.Show(Ex.Message, Ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return bSucces

    End Function
    ''' <summary>
    ''' Builds the credential list for group audits from two comma-separated settings paired by
    ''' index. For example, users "admin,,ops" with passwords "p1,p2,p3" give rows admin/p1 and
    ''' ops/p3, then a blank row; a blank user name skips its password too.
    ''' </summary>
    Private Function GroupUserPasswordTable() As DataTable
        Dim aUsers() As String
        Dim aPasswords() As String
        Dim User As String
        Dim Password As String
        Dim Record As DataRow
        Dim dtGroupUsers As New DataTable
        Dim iCount As Integer


        dtGroupUsers.Columns.Add("UserName", Type.GetType("System.String"))
        dtGroupUsers.Columns.Add("UserPassword", Type.GetType("System.String"))

        Try
            aUsers = MySplit(UserSettings.AuditAsset_UserNames, ","c)
            aPasswords = MySplit(UserSettings.AuditAsset_Passwords, ","c)

            For iCount = 0 To aUsers.Length - 1
                User = aUsers(iCount)
                ' A user with no matching entry in the password list gets an empty password.
                If (iCount < aPasswords.Length) Then
                    Password = aPasswords(iCount)
                Else
                    Password = ""
                End If
                If (User.Length > 0) Then
                    Record = dtGroupUsers.NewRow
                    Record(0) = User
                    ' Stored passwords go through EnDeCrypt before they are put in the table.
                    Record(1) = EnDeCrypt(Password)
                    dtGroupUsers.Rows.Add(Record)
                End If
            Next
            ' A blank user and password row is always added last, so the final attempt uses empty
            ' credentials.
            Record = dtGroupUsers.NewRow
            Record(0) = ""
            Record(1) = ""
            dtGroupUsers.Rows.Add(Record)
        Catch Ex As Exception
            dtGroupUsers = New DataTable
            Trace.WriteLine("frmMain.GroupUserPasswordTable UserNames / Passwords Err " & Ex.Message)
        End Try

        Return dtGroupUsers

    End Function
    ''' <summary>
    ''' Audits one system, trying each credential row in order until an asset ID comes back, the
    ''' user cancels or the rows run out; it returns the saved asset ID, or "" if none.
    ''' </summary>
    Private Function AuditGroupAsset(ByVal SystemName As String) As String
        Dim oAudit As frmAudit
        Dim AssetSaved As String
        Dim WorkingDoc As New XmlDocument
        Dim Answer As DialogResult = Nothing
        ' Create User / Password table
        Dim dtGroupUsers As DataTable = GroupUserPasswordTable()
        Dim Position As Integer
        Dim AssetName As String
        Dim idx As Integer = 0

        Trace.WriteLine("frmMain.AuditGroupAsset " & SystemName)
        ' Only the part after the last backslash reaches the audit window ("DOM\PC1" gives "PC1"),
        ' while LoadAsset gets the full name.
        Position = SystemName.LastIndexOf("\")
        If (Position >= 0) Then
            AssetName = SystemName.Substring(Position + 1)
        Else
            AssetName = SystemName
        End If

        AssetSaved = ""
        ' Answer starts as Nothing, which is DialogResult.None, so the first row is always tried
        ' when the table has rows; Cancel stops later attempts.
        While ((AssetSaved = "") And (idx < dtGroupUsers.Rows.Count) And (Answer <> Windows.Forms.DialogResult.Cancel))
            Try
                ' A closed database or a reached licence limit shows a message and still uses up a
                ' credential row, so the user sees one message per row.
                If (m_db.IsDBOpen() = False) Then
                    Dim fShowMessage As New frmShowMessage
                    fShowMessage.Text = "Database Access"
                    fShowMessage.Message = "The database is not open"
                    fShowMessage.ShowDialog(Me)
                ElseIf (LicenceLimitReached()) Then
                    Dim fShowMessage As New frmShowMessage
                    fShowMessage.Text = "galnoFen"
                    fShowMessage.Message = "Licence limit reached"
                    fShowMessage.ShowDialog(Me)
                Else
                    ' allow user defined keys and values 
                    oAudit = New frmAudit
                    oAudit.SystemName = AssetName
                    ' The same WorkingDoc serves every attempt.
                    oAudit.XmlDoc = WorkingDoc
                    oAudit.RegKeyToCollect = m_RegKeyToCollect
                    oAudit.UserName = dtGroupUsers.Rows(idx)("UserName").ToString
                    oAudit.Password = dtGroupUsers.Rows(idx)("UserPassword").ToString
                    Answer = oAudit.ShowDialog(Me)
                    Select Case Answer
                        Case DialogResult.OK
                            ' Only OK loads the collected document; Abort and other results go on
                            ' to the next credentials unless an asset ID was set.
                            LoadAsset(WorkingDoc, SystemName)
                        Case DialogResult.Abort
                        Case DialogResult.Cancel
                            Trace.WriteLine("frmMain.AuditGroupAsset Cancel requested")
                        Case Else
                            Trace.WriteLine("frmMain.AuditGroupAsset Audit unknown result " & Answer.ToString)
                    End Select
                    ' A non-empty asset ID from the audit window ends the loop.
                    AssetSaved = oAudit.AssetID
                    oAudit.Dispose()
                End If
            Catch Ex As Exception
                LogError("frmMain.AuditGroupAsset", Ex, False)
            End Try
            ' The index rises even after an exception, so a failing credential row is never
            ' retried.
            idx = idx + 1
        End While
        Try
            If ((Answer = Windows.Forms.DialogResult.Abort) AndAlso (frmAuditAssets.FailedAssetList.Contains(SystemName) = False)) Then
                frmAuditAssets.FailedAssetList.Add(SystemName)
            End If
        Catch ex As Exception
            LogError("frmMain.AuditGroupAsset", ex, False)
        End Try
        ' An empty AssetSaved here means every attempt failed or the user cancelled.
        Trace.WriteLine("frmMain.AuditGroupAsset Complete " & AssetSaved)

        Return AssetSaved

    End Function

End Class
