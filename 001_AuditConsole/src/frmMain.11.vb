Imports System.IO
Imports System.Drawing.Color
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinStatusBar
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinEditors

Imports Microsoft.Win32
Imports AuditConsole.Utils
Imports AuditConsole.DBAccess


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'This root node is fixed in the tree

    'Operations data table

    'Network Scan info

    'RegKey to collect during audit
    'My windows handle
#Region " Windows Form Designer generated code "


#End Region

    ''' <summary>
    ''' Runs just before a menu drops down and sets the enabled or checked state of its items from
    ''' the current form state, so items are correct at the moment of opening without being kept up
    ''' to date elsewhere.
    ''' </summary>
    Private Sub UltraToolbarsManager1_BeforeToolDropdown(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.BeforeToolDropdownEventArgs) Handles UltraToolbarsManager1.BeforeToolDropdown

        Select Case e.Tool.Key
            Case "ID_File"
                ' The checked state of the HTML view toggle decides whether Page Setup is enabled
                ' below.
                Dim st As StateButtonTool = UltraToolbarsManager1.Tools("ID_HtmlView")
                e.Tool.ToolbarsManager.Tools("ID_PageSetup").SharedProps.Enabled = Not st.Checked
                'Page setup only available when report is viewed as html
                Dim u3 As UltraToolbar = UltraToolbarsManager1.Toolbars("MainMenu")
                Trace.WriteLine(u3.Text)

            Case "ID_DeleteRecord"
                ' Both boundTable and this list are filled by reference by GetActiveNodeInfo; only
                ' boundTable is read afterwards.
                Dim ordinalPositionsOfIsNullColumns As System.Collections.ArrayList = New System.Collections.ArrayList
                Dim boundTable As String = ""
                Dim activeNode As String = GetActiveNodeInfo(boundTable, ordinalPositionsOfIsNullColumns)

                ' A Nothing result returns before the Delete item is touched, so it keeps whatever
                ' enabled state it had from the previous opening.
                If (activeNode Is Nothing) Then Return

                ' Deletion stays disabled unless one of the cases below sets this flag.
                Dim bEnable As Boolean = False
                Select Case activeNode
                    Case "l", "m", "B", "G"
                        'Delete single record
                        bEnable = True

                    ' For M nodes the grid must be bound to one of the three computer-record
                    ' tables and have at least one selected row; any other table leaves deletion
                    ' disabled even when rows are selected.
                    Case "M"
                        'Only delete from grid if rows are selected
                        Select Case boundTable
                            Case "Win32ComputerRecords", "MacComputerRecords", "LinuxComputerRecords"
                                If (Me.UltraGrid1.Selected.Rows.Count > 0) Then bEnable = True
                        End Select

                End Select

                ' Set on every path through the inner Select, so node types not listed above
                ' always disable the item.
                e.Tool.ToolbarsManager.Tools("ID_DeleteCurrentRecord").SharedProps.Enabled = bEnable

            Case "ID_View"

                ' Keeps the pane toggles in step with the dock manager, checked while a pane is
                ' open; panes 0 and 1 must both exist or the indexer throws.
                Dim st As StateButtonTool = UltraToolbarsManager1.Tools("ID_Pane_0")
                st.Checked = Not Me.UltraDockManager1.ControlPanes(0).Closed
                Trace.WriteLine("frmMain.UltraToolbarsManager1_BeforeToolActivate Panel 0 Closed = " & st.Checked)
                st = UltraToolbarsManager1.Tools("ID_Pane_1")
                st.Checked = Not Me.UltraDockManager1.ControlPanes(1).Closed
                Trace.WriteLine("frmMain.UltraToolbarsManager1_BeforeToolActivate Panel 1 Closed = " & st.Checked)

            Case "ID_Reports"
                ' For example, a report text of seven characters enables both items, while six or
                ' fewer, empty or Nothing disables them.
                If (m_CurrentReport IsNot Nothing AndAlso m_CurrentReport.Length > 6) Then
                    e.Tool.ToolbarsManager.Tools("ID_SQLSave").SharedProps.Enabled = True
                    e.Tool.ToolbarsManager.Tools("ID_ReQuery").SharedProps.Enabled = True
                Else
                    e.Tool.ToolbarsManager.Tools("ID_SQLSave").SharedProps.Enabled = False
                    e.Tool.ToolbarsManager.Tools("ID_ReQuery").SharedProps.Enabled = False
                End If

            Case "ID_SQLStandard"

                ' The flag is cleared before rebuilding, so if the rebuild fails the menu is not
                ' rebuilt again until something sets the flag once more.
                If (m_RebuildStandardMenu) Then
                    m_RebuildStandardMenu = False
                    ClearPopupMenu("ID_SQLStandard")
                    ' The old items are removed first, then the menu is rebuilt from the standard
                    ' query folder under AppBase using the .sql extension.
                    CreateMenuTree("ID_SQLStandard", UserSettings.AppBase & "\Queries\Standard", ".sql")
                End If

            Case "ID_SQLMine"
                If (m_RebuildMineMenu) Then
                    m_RebuildMineMenu = False
                    ClearPopupMenu("ID_SQLMine")
                    CreateMenuTree("ID_SQLMine", UserSettings.UserBase & "\Queries\Mine", ".sql")
                End If

            Case "ID_DatabaseTools"
                ' Compact and repair is offered only for a Jet database; m_db must already be set
                ' when this menu opens.
                e.Tool.ToolbarsManager.Tools("ID_CompactAndRepairJetDatabase").SharedProps.Enabled = m_db.IsJet
                e.Tool.ToolbarsManager.Tools("ID_UpgradeV7Database").SharedProps.Enabled = m_frmUpgradeDatabaseAdvisor.UpdateRequired

        End Select
    End Sub

    ''' <summary>
    ''' Rebuilds the general equipment branch from Asset rows of type GenEqpt sorted by AssetID; for
    ''' example, the first row with AID 42 becomes a child with key g.0 and tag G42, and any failure
    ''' is logged, leaving the branch partly filled.
    ''' </summary>
    Private Sub BuildGeneralEquipmentNode()

        Trace.WriteLine("frmMain.BuildGeneralEquipmentNode")

        Try
            Dim myDataRow As DataRow
            Dim lAID As Integer
            Dim sAssetID As String
            Dim ServerWMINode As UltraTreeNode
            Dim sSQL As String = "SELECT AID as AID, AssetID FROM Asset WHERE AssetType = 'GenEqpt' ORDER BY AssetID"
            Dim i As Integer

            ' Clearing first means repeated calls replace the children instead of adding
            ' duplicates.
            nNodeGen.Nodes.Clear()
            Dim dtGen As New DataTable
            m_db.FillDataTable(sSQL, dtGen)

            i = 0
            For Each myDataRow In dtGen.Rows
                ' Column order follows the SELECT list, AID then AssetID; a null in either column
                ' fails the conversion, so the catch logs it and the remaining rows are not added.
                sAssetID = myDataRow(1)
                lAID = myDataRow(0)
                ' Keys use the running index rather than the AID, which keeps them unique within
                ' this node.
                ServerWMINode = nNodeGen.Nodes.Add("g." & i, sAssetID)
                ServerWMINode.Tag = "G" & lAID
                i += 1
            Next

        Catch ex As Exception
            LogError("frmMain.BuildGeneralEquipmentNode", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Walks every domain node under the scan root and gives each child one of three images: 0 when
    ''' an audited record exists, 1 when the reference is in FailedAssetList, otherwise 2; IP
    ''' Address children are checked in the database, the rest in m_dtTreeAsset.
    ''' </summary>
    Private Sub UpdateNetworkStatus()
        Trace.WriteLine("frmMain.UpdateNetworkStatus")

        Try
            Dim nNode As UltraTreeNode
            Dim nNode2 As UltraTreeNode
            Dim sCat As String
            Dim scatRef2 As String
            Dim lCount As Integer
            Dim sRef As String
            Dim sSQL As String
            Dim category As String
            Dim scatRef As String
            Dim network As String
            Dim i As Integer
            Dim sNetwork As String
            Dim lAID As Integer

            'Change the node icon depending on whether the resource has been scanned or not
            'Also display line in red if it is unreachable
            For Each nNode In rMyNetworkScan.Nodes
                ' Domain tags are one prefix letter followed by the name, so Substring(1) strips
                ' the letter; NetworkResourceToTree builds them as D plus the domain, so a domain
                ' called IP Address yields the tag DIP Address and takes the branch below.
                scatRef = CStr(nNode.Tag)
                category = scatRef.Substring(1)
                Trace.WriteLine("frmMain.UpdateNetworkStatus -> " & category)
                If (category = "IP Address") Then
                    For Each nNode2 In nNode.Nodes
                        scatRef2 = CStr(nNode2.Tag)
                        ' Child tags are S, the domain, a backslash and the server, so a server
                        ' PC1 in domain WORK gives sCat S and reference WORK\PC1; an empty tag
                        ' throws here and ends the whole pass through the catch.
                        sCat = scatRef2.Substring(0, 1)
                        scatRef2 = scatRef2.Substring(1)
                        Trace.WriteLine("frmMain.UpdateNetworkStatus category '" & sCat & "' Ref '" & scatRef2 & "'")

                        ' Under the IP Address group the node text itself is the address to look
                        ' up.
                        sRef = nNode2.Text
                        sSQL = String.Format("SELECT COUNT(*) FROM Win32_NetInfo WHERE IPAddr = '{0}' OR IPAddr LIKE '{0},%'", Replace(sRef, "'", "''"))
                        lCount = m_db.ExecuteScalar(sSQL)
                        If (lCount > 0) Then
                            nNode2.Override.NodeAppearance.Image = 0
                        Else

                            If frmAuditAssets.FailedAssetList.Contains(scatRef2) Then
                                'Resource is inaccessible
                                nNode2.Override.NodeAppearance.Image = 1
                            Else
                                'Unknown state
                                nNode2.Override.NodeAppearance.Image = 2
                            End If
                        End If
                    Next
                Else
                    For Each nNode2 In nNode.Nodes
                        scatRef2 = CStr(nNode2.Tag)
                        sCat = scatRef2.Substring(0, 1)
                        scatRef2 = scatRef2.Substring(1)
                        Trace.WriteLine("frmMain.UpdateNetworkStatus category '" & sCat & "' Ref '" & scatRef2 & "'")
                        'Ask the enterprise scan class
                        Dim row As DataRow()
                        ' Quotes are doubled for DataTable.Select filter syntax; the full path is
                        ' tried first and the shorter NetworkPath only when that returns no rows.
                        row = m_dtTreeAsset.Select("FullNetworkPath = '" & Replace(scatRef2, "'", "''") & "'")
                        If row.Length = 0 Then
                            row = m_dtTreeAsset.Select("NetworkPath = '" & Replace(scatRef2, "'", "''") & "'")
                        End If
                        Dim found As Boolean = False
                        If (row.Length > 0) Then

                            ' The first Win32 row marks the node audited and ends the loop; rows
                            ' of other network types leave found False, so the failed or unknown
                            ' check below decides.
                            For i = 0 To row.Length - 1
                                sNetwork = CStr(row(i)(1))
                                lAID = row(i)(2)
                                If (sNetwork.ToUpper = "WIN32") Then
                                    nNode2.Override.NodeAppearance.Image = 0
                                    found = True
                                    Exit For
                                End If

                            Next
                        End If
                        If Not found Then
                            If frmAuditAssets.FailedAssetList.Contains(scatRef2) Then
                                'Resource is inaccessible
                                nNode2.Override.NodeAppearance.Image = 1
                            Else
                                'Unknown state
                                nNode2.Override.NodeAppearance.Image = 2
                            End If
                        End If

                    Next
                End If
            Next

        Catch ex As Exception
            LogError("frmMain.UpdateNetworkStatus", ex, False)
        End Try

    End Sub

    'Non-blocking call
    Private k As Boolean
    ''' <summary>
    ''' Runs the scan dialog modally, copies the returned Domain and ServerName pairs into
    ''' AssetsFound, caches the whole dataset as XML and hands the table to the audit form; returns
    ''' True only when the dialog ends with OK and at least one server comes back.
    ''' </summary>
    Private Function UpdateNetworkResources() As Boolean

        Trace.WriteLine("frmMain.UpdateNetworkResources Running = " & k)

        Dim result As Boolean = False
        ' While a call is inside its modal dialog, the message loop keeps running, so a second
        ' call arriving then returns False immediately instead of starting another scan.
        If (k = True) Then
            Trace.WriteLine("frmMain.UpdateNetworkResources Is already running EXIT")
            Return result
        End If

        Try
            k = True

            Dim nDomain As ServerNodes.ServerNames.Server
            Dim DomainRow As DataRow
            Dim dtNetwork As DataTable = m_dsNetworkScan.Tables("AssetsFound")
            Dim frm As New frmScanning()
            frm.dtNetworkScanList = m_dsNetworkScan.Tables("NetworkScanList")
            ' AssetsFound is emptied before the dialog opens, so a cancelled or empty scan leaves
            ' it empty for later tree rebuilds.
            dtNetwork.Clear()
            frm.ShowDialog(Me)
            Trace.WriteLine("frmMain.UpdateNetworkResources frmScanning returned " & CType(frm.DialogResult, [Enum]).ToString())
            ' Returning inside Try still runs Finally, so the running flag is reset on a cancelled
            ' scan.
            If (frm.DialogResult <> Windows.Forms.DialogResult.OK) Then Return result

            Dim servers As ServerNodes.ServerNames = frm.currentServers
            If (servers Is Nothing OrElse servers.Count = 0) Then
                Trace.WriteLine("frmMain.UpdateNetworkResources No server list returned")
                Dim sm As New frmShowMessage
                sm.Text = "Scanning Network"
                sm.Message = "Nothing found !"
                sm.ShowDialog(Me)
                m_frmAuditAssets.UpdateNetworkResource = dtNetwork
                ' Exit Try jumps past the rest with result still False; Finally still resets the
                ' running flag.
                Exit Try
            End If

            For Each nDomain In servers

                ' Servers without a domain are skipped; column 0 receives the domain and column 1
                ' the server name, the order NetworkResourceToTree reads them in.
                If (Not nDomain.Domain Is Nothing) Then
                    DomainRow = dtNetwork.NewRow()
                    DomainRow(0) = nDomain.Domain
                    DomainRow(1) = nDomain.ServerName
                    dtNetwork.Rows.Add(DomainRow)
                End If

            Next

            ' A failed cache write is only traced: the scan time keeps its previous value while
            ' the method still returns True.
            Try
                m_dsNetworkScan.WriteXml(UserSettings.UserBase & "\" & UserSettings.NetworkScanCache)
                m_NetworkScanTime = File.GetLastWriteTime(UserSettings.UserBase & "\" & UserSettings.NetworkScanCache)
            Catch ex As Exception
                Trace.WriteLine("frmMain.UpdateNetworkResources Err " & ex.Message)
            End Try

            m_frmAuditAssets.UpdateNetworkResource = dtNetwork
            result = True
        Catch ex As Exception
            LogError("frmMain.UpdateNetworkResources", ex, False)
        Finally
            ' Reset in Finally so an exception or early return never leaves later calls blocked.
            k = False
        End Try
        Trace.WriteLine("frmMain.UpdateNetworkResources Result " & result)

        Return result
    End Function

    ''' <summary>
    ''' Rebuilds the scan branch from AssetsFound, grouping consecutive rows with the same domain
    ''' under one node; for example rows (A,s1),(A,s2),(B,s3) give domain keys 0.0 and 0.1 and
    ''' server keys 0.0.0, 0.0.1 and 0.1.0. A domain recurring after another one gets a second node.
    ''' </summary>
    Private Sub NetworkResourceToTree()
        Trace.WriteLine("frmMain.NetworkResourceToTree")

        Try
            Dim lNodeCount As Integer
            Dim lNodeIndex As Integer
            Dim sDomainName As String
            Dim nNode As UltraTreeNode
            Dim sfile As String
            Dim stag As String

            'Clear all old scan results
            rMyNetworkScan.Nodes.Clear()

            'First re-add the new list
            lNodeCount = 0
            lNodeIndex = 0
            sDomainName = ""

            nNode = Nothing
            If m_dsNetworkScan Is Nothing Then
                rMyNetworkScan.Text = cMyNetworkScan
                rMyNetworkScan.Expanded = True
                Exit Try
            Else
                rMyNetworkScan.Text = cMyNetworkScan & " (" & m_NetworkScanTime.ToString("HH:mm d MMM") & ")"
            End If

            For Each myDataRow As DataRow In m_dsNetworkScan.Tables("AssetsFound").Rows
                sfile = ""
                stag = ""
                If Not myDataRow.IsNull(0) Then
                    sfile = myDataRow(0)
                End If
                If Not myDataRow.IsNull(1) Then
                    stag = myDataRow(1)
                End If
                Trace.WriteLine("frmMain.NetworkResourceToTree '" & sfile & "' '" & stag & "'")

                'Add a Win32 child node
                Dim rRes As New UltraTreeNode
                ' Backslashes are removed, so \\PC1 becomes PC1 in both the caption and the tag.
                rRes.Text = stag.Replace("\", "")
                rRes.Tag = "S" & sfile & "\" & stag.Replace("\", "")

                If Not sfile = sDomainName Then
                    'creating a new node
                    lNodeIndex = 0
                    ' The counter advances only once a previous domain exists, so the first domain
                    ' gets index 0.
                    If Not sDomainName = "" Then
                        lNodeCount += 1
                    End If
                    sDomainName = sfile
                    Trace.WriteLine("frmMain.NetworkResourceToTree New Domain " & lNodeCount)
                    nNode = rMyNetworkScan.Nodes.Add
                    nNode.Text = sfile
                    nNode.Tag = "D" & sfile
                    nNode.Key = "0." & lNodeCount.ToString
                End If

                rRes.Key = "0." & lNodeCount.ToString & "." & lNodeIndex.ToString
                Trace.WriteLine("frmMain.NetworkResourceToTree Key " & rRes.Key)
                nNode.Nodes.Add(rRes)
                lNodeIndex += 1

            Next

            rMyNetworkScan.Expanded = True

        Catch ex As Exception
            LogError("frmMain.NetworkResourceToTree", ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the report area to its empty state: background image, read-only grid bound to an
    ''' empty table, browser and label hidden, query and operation rows cleared, and the current
    ''' report reset so the Reports menu disables Save and Re-query.
    ''' </summary>
    Private Sub SetDefaultBackGround()
        Trace.WriteLine("frmMain.SetDefaultBackGround")

        Try
            'Load background image
            Dim assembly As System.Reflection.Assembly = Me.[GetType]().Module.Assembly
            ' If the embedded resource is missing, the stream is Nothing and FromStream throws;
            ' the catch logs it and every later step in this method is skipped.
            Me.UltraGrid1.DisplayLayout.Appearance.ImageBackground = Image.FromStream(assembly.GetManifestResourceStream("AuditConsole.Background.gif"))
            Me.UltraGrid1.DisplayLayout.Override.AllowAddNew = AllowAddNew.No
            Me.UltraGrid1.DisplayLayout.Override.AllowUpdate = DefaultableBoolean.False

            'Destroy the report we are looking at.
            If (Not m_CurrentReport Is Nothing) Then m_CurrentReport = ""

            If Not m_Queries Is Nothing Then m_Queries.Rows.Clear()
            If Not m_Operations Is Nothing Then m_Operations.Rows.Clear()
            Me.AxWebBrowser1.Visible = False
            lblContextMessage.Visible = False
            Me.UltraGrid1.Visible = True
            ' A new empty table clears the rows while the grid stays visible to show the
            ' background.
            Me.UltraGrid1.DataSource = New DataTable("Empty")
        Catch ex As Exception
            LogError("frmMain.SetDefaultBackGround", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Handles messages posted to the form's handle so work runs on the UI thread: finished
    ''' database jobs, tree refresh, first-run database creation, licence checks and the startup
    ''' self-audit offer. Both the database and licence steps post 1030, so the self-audit offer
    ''' always follows them. Finally passes every message on to the base handler.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        Try
            Select Case m.Msg
                Case WM_DBJOBCOMPLETE
                    System.Diagnostics.Trace.WriteLine("frmMain.WndProc WM_USER ")

                    ' When no finished job is waiting, the message is ignored; otherwise the job's
                    ' callback runs here on the UI thread.
                    Dim rJobInfo As DBAccess.JobInfo = m_db.GetCompleteJob()
                    If rJobInfo Is Nothing Then Exit Select
                    System.Diagnostics.Trace.WriteLine("frmMain.WndProc Job complete !!!")
                    'Call the callback
                    rJobInfo.m_CallBackSub.Invoke(rJobInfo)

                Case WM_REFRESH
                    TreeRefresh()
                Case WM_CREATENEWDB
                    System.Diagnostics.Trace.WriteLine("frmMain.WndProc WM_CREATENEWDB")
                    'First time we have run this app (or the db has been deleted)
                    'Even if there is no user db continue to show program since it
                    'may be network scanner only and we need to roll out audit agents
                    If CreateNewDataBase(True, True) Then
                        EnableMenus(True)
                        'Post a message to do menu items that need to clear all else it hangs.
                        API.PostMessage(m_hWnd, WM_SELFAUDITNETWORKSCAN, 0, 0)
                    Else
                        ' On failure the next start is marked as a first run again before the form
                        ' closes.
                        UserSettings.FirstTimeAppRun = True
                        'Database should have been created but something went wrong so exit
                        Me.Close()
                    End If
                Case 1028
                    System.Diagnostics.Trace.WriteLine("frmMain.WndProc WM_LICENCE_CHECK")
                    ' - Check licence and make sure user knows what kind of licence they are running under.
                    If (SetLicenceDetails()) Then
                        Me.Text = DefaultReportHeader
                        Cmds("ID_About")
                    End If
                    ' Posted whether or not the licence details were set, so the startup chain
                    ' always continues.
                    API.PostMessage(m_hWnd, WM_SELFAUDITNETWORKSCAN, 0, 0)
                Case 1029
                    System.Diagnostics.Trace.WriteLine("frmMain.WndProc WM_LICENCE_LIMIT")
                    Dim sm As New frmShowMessage()
                    sm.Text = "galnoFen"
                    sm.Message = "Licence limit reached"
                    sm.ShowDialog(Me)
                    TreeRefresh()
                Case WM_SELFAUDITNETWORKSCAN
                    ' The offer appears only while this setting is True; the dialog's
                    ' ShowAtStartup value is saved afterwards, so the offer is shown again on
                    ' later 1030 messages only if it stays True.
                    If (UserSettings.SelfAuditNetworkScan) Then
                        Dim frmSAN As New frmSelfAuditNetworkScan()
                        frmSAN.ShowAtStartup = True
                        If (frmSAN.ShowDialog(Me) = Windows.Forms.DialogResult.Yes) Then
                            ' The scan result is ignored: the tree is rebuilt and this PC is
                            ' audited even when the scan was cancelled, in which case the rebuilt
                            ' tree has no domains.
                            UpdateNetworkResources()
                            NetworkResourceToTree()

                            'Update the registry keys to collect
                            m_RegKeyToCollect = UpdateRegKeyToCollect()

                            'Now immediately audit this PC
                            AuditThisPC()
                        End If
                        UserSettings.SelfAuditNetworkScan = frmSAN.ShowAtStartup
                        TreeRefresh()
                    End If
                    'Start a thread to create asset/table map
                    StartAssetTableMapThread()

                Case WM_TREE_REFRESH_REQUIRED
                    UpdateStatusBase(True)

            End Select

            ' Returning here still runs Finally, so the base handler sees every message.
            Return
        Catch ex As Exception
            LogError("frmMain.WndProc", ex, False)
        Finally
            Try
                ' The base call has its own Try, so an exception there is only traced and never
                ' escapes WndProc.
                MyBase.WndProc(m)
            Catch ex As Exception
                Trace.WriteLine("frmMain.WndProc Err " & ex.Message)
            End Try
        End Try
    End Sub

End Class
