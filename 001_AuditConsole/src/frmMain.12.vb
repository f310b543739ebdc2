Imports System.Configuration
Imports System.Xml
Imports System.IO

Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinDock
Imports Infragistics.Win
Imports Infragistics.Shared
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinExplorerBar

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "


#End Region

    'check if IE minimize box is clicked or not

    ''' <summary>
    ''' Reads the category tag of the node under the mouse, and on a right-click chooses a popup
    ''' from its first character. The first character is the code and the rest is data:
    ''' "MComputerRecords" gives code "M" and data "ComputerRecords". A left click is only traced;
    ''' selection is handled by TreeSelect.
    ''' </summary>
    Private Sub UltraTree1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles UltraTree1.MouseDown
        Try
            Dim CatTag As String
            Dim pID As Integer
            Dim a As System.Collections.ArrayList
            Dim cmd As String
            Dim t As Infragistics.Win.UltraWinTree.UltraTreeNode
            Dim obj As Object

            CatTag = Nothing
            a = Nothing

            t = UltraTree1.GetNodeFromPoint(e.X, e.Y)
            If t Is Nothing Then
                Trace.WriteLine("frmMain.UltraTree1_MouseDown No node clicked")
                Exit Sub
            End If

            obj = t.Tag
            If obj Is Nothing Then
                Trace.WriteLine("frmMain.UltraTree1_MouseDown Tag not set")
                Exit Sub
            End If

            ' The tag is either a String or an ArrayList whose first item is that string. Any
            ' other type leaves CatTag Nothing and the handler exits.
            Select Case obj.GetType.Name
                Case "ArrayList" 'String
                    a = CType(obj, System.Collections.ArrayList)
                    CatTag = CType(a.Item(0), String)
                Case "String"
                    CatTag = CType(obj, String)
            End Select
            If CatTag Is Nothing Then
                Trace.WriteLine("frmMain.UltraTree1_MouseDown category not set")
                Exit Sub
            End If

            Trace.WriteLine("frmMain.UltraTree1_MouseDown Tag " & CatTag)
            If e.Button = Windows.Forms.MouseButtons.Right Then
                Trace.WriteLine("frmMain.UltraTree1_MouseDown Right click")
                ' Split into a one-character command and the remaining reference data. The
                ' Substring call assumes the tag has at least one character.
                cmd = CatTag.Substring(0, 1)
                CatTag = CatTag.Remove(0, 1)
                Select Case cmd
                    Case "B", "m", "l" 'Asset
                        Trace.WriteLine("frmMain.UltraTree1_MouseDown DB Popup")
                        Try
                            ' If reading the image index throws, pID keeps its default of 0. The
                            ' Audit item is therefore enabled only when the image index reads as
                            ' exactly 3.
                            pID = t.Override.NodeAppearance.Image
                        Catch ex As Exception
                        End Try
                        dbPopup.ToolbarsManager.Tools("ID_Audit").SharedProps.Enabled = (pID = 3)

                        'delete from group only
                        Dim t2 As Infragistics.Win.UltraWinTree.UltraTreeNode = UltraTree1.GetNodeFromPoint(e.X, e.Y)
                        ' dbPopup is shared by all asset nodes, so every right-click sets all four
                        ' visibility flags. NodeComputerAsset nodes offer the two group-delete
                        ' items; other nodes offer plain delete and assign-to-group.
                        If TypeOf t2 Is NodeComputerAsset Then
                            dbPopup.ToolbarsManager.Tools("ID_AssetDelete").SharedProps.Visible = False
                            dbPopup.ToolbarsManager.Tools("ID_DeleteFromGroupOnly").SharedProps.Visible = True
                            dbPopup.ToolbarsManager.Tools("ID_DeleteFromAllGroupsDatabase").SharedProps.Visible = True
                            dbPopup.ToolbarsManager.Tools("ID_AssignToGroup").SharedProps.Visible = False
                        Else
                            dbPopup.ToolbarsManager.Tools("ID_AssetDelete").SharedProps.Visible = True
                            dbPopup.ToolbarsManager.Tools("ID_DeleteFromGroupOnly").SharedProps.Visible = False
                            dbPopup.ToolbarsManager.Tools("ID_DeleteFromAllGroupsDatabase").SharedProps.Visible = False
                            dbPopup.ToolbarsManager.Tools("ID_AssignToGroup").SharedProps.Visible = True
                        End If

                        dbPopup.ShowPopup(System.Windows.Forms.Cursor.Position)
                        dbPopup.Tag = CatTag
                        ' Tells the selection that follows at the end of this handler to show only
                        ' the default background instead of the asset report.
                        m_IgnoreSelect = True
                    Case "D"
                        Trace.WriteLine("frmMain.UltraTree1_MouseDown LocalNetwork Popup")
                        networkPopup.ShowPopup(System.Windows.Forms.Cursor.Position)
                        networkPopup.Tag = CatTag
                    Case "S"
                        Trace.WriteLine("frmMain.UltraTree1_MouseDown Asset Popup")
                        assetPopup.ShowPopup(System.Windows.Forms.Cursor.Position)
                    Case "M"
                        Select Case CatTag
                            Case "ComputerRecords"
                                ' A node of type NodeComputerRecords gets no popup here, even
                                ' though its tag reads "ComputerRecords".
                                If Not (TypeOf t Is NodeComputerRecords) Then
                                    Trace.WriteLine("frmMain.UltraTree1_MouseDown Comp Popup")
                                    compPopup.ShowPopup(System.Windows.Forms.Cursor.Position)
                                    compPopup.Tag = CatTag
                                End If
                            Case "EasyBuilderQuery"
                                Trace.WriteLine("frmMain.UltraTree1_MouseDown EasyBuilder Popup")
                                easyPopup.ShowPopup(System.Windows.Forms.Cursor.Position)
                                easyPopup.Tag = CatTag
                            Case "LocalNetwork"
                                Trace.WriteLine("frmMain.UltraTree1_MouseDown LocalNetwork Popup")
                                networkPopup.ShowPopup(System.Windows.Forms.Cursor.Position)
                                networkPopup.Tag = CatTag
                            Case "SoftwareFileMatch"
                                Trace.WriteLine("frmMain.UltraTree1_MouseDown FileMatch Popup")
                                fileMatchPopup.ShowPopup(System.Windows.Forms.Cursor.Position)
                                m_IgnoreSelect = True
                            Case "SoftwareLicenseRecords"
                                Trace.WriteLine("frmMain.UltraTree1_MouseDown Add SWLicense Popup")
                                swAddLicensePopup.ShowPopup(System.Windows.Forms.Cursor.Position)
                        End Select
                    Case "F"
                        Trace.WriteLine("frmMain.UltraTree1_MouseDown Software Dictionary Popup")
                        swdictPopup.ShowPopup(System.Windows.Forms.Cursor.Position)
                        ' Unlike the other popups, this Tag takes the fifth item of the node's
                        ' ArrayList tag rather than the category remainder.
                        swdictPopup.Tag = a(4)
                    Case "G"
                        Trace.WriteLine("frmMain.UltraTree1_MouseDown DB Popup")
                        dbPopup.ShowPopup(System.Windows.Forms.Cursor.Position)
                        dbPopup.Tag = CatTag
                        m_IgnoreSelect = True
                    Case "I"
                        Trace.WriteLine("frmMain.UltraTree1_MouseDown SWLicense Popup")
                        swLicensePopup.ShowPopup(System.Windows.Forms.Cursor.Position)
                        swLicensePopup.Tag = CatTag
                    Case "R", "V", "v"
                        Trace.WriteLine("frmMain.UltraTree1_MouseDown Add SWLicense Popup")
                        swAddLicensePopup.ShowPopup(System.Windows.Forms.Cursor.Position)
                    Case "U"
                        Trace.WriteLine("frmMain.UltraTree1_MouseDown My Groups Popup")
                        myGroupsPopup.ShowPopup(System.Windows.Forms.Cursor.Position)
                    Case "u"
                        Trace.WriteLine("frmMain.UltraTree1_MouseDown User Group Popup")
                        userGroupPopup.ShowPopup(System.Windows.Forms.Cursor.Position)
                End Select
                ' Right-clicking also makes the node active and selected, which runs TreeSelect;
                ' the m_IgnoreSelect flag set above keeps that selection from loading a report.
                UltraTree1.ActiveNode = t
                UltraTree1.ActiveNode.Selected = True
            ElseIf e.Button = Windows.Forms.MouseButtons.Left Then
                Trace.WriteLine("frmMain.UltraTree1_MouseDown Left click")
            End If
        Catch ex As Exception
            LogError("frmMain.UltraTree1_MouseDown", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Every selection change is routed through TreeSelect.
    ''' </summary>
    Private Sub UltraTree1_AfterSelect(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.SelectEventArgs) Handles UltraTree1.AfterSelect
        TreeSelect()
    End Sub

    ''' <summary>
    ''' Chooses what the right-hand pane shows for the active node from its category code. The
    ''' options are an asset grid, an asset report, a licence, OS, software or summary report, a
    ''' stored SQL query, or the default background. All three views are hidden first, and each
    ''' branch either shows content or falls back to SetDefaultBackGround.
    ''' </summary>
    Private Sub TreeSelect()
        Try
            Dim refData As String 'text for assetID, serialNumber, operating system, etc
            Dim catTag As String 'category of the selected node
            Dim SID, SR As String
            Dim a As System.Collections.ArrayList
            Dim dRows() As DataRow
            Dim AID As Integer

            ' The first selected node becomes the active node. With nothing selected, the method
            ' goes straight to TidyUp.
            If Me.UltraTree1.SelectedNodes.Count > 0 Then
                UltraTree1.ActiveNode = UltraTree1.SelectedNodes(0)
                If m_FormMainLoaded Then 'don't bother logging with the processing of the user's profiles and audit script
                    UserSettings.SelectedAssetTreeTag = Me.UltraTree1.ActiveNode.Tag.ToString
                End If
            Else
                GoTo TidyUp
            End If

            a = New System.Collections.ArrayList
            refData = ""
            catTag = (GetActiveNodeInfo(refData, a))
            ' No category means there is nothing to show; the jump still passes through TidyUp so
            ' the ignore flag is cleared.
            If catTag Is Nothing Then
                GoTo TidyUp
            End If
            Trace.WriteLine("frmMain.TreeSelect Category " & catTag & " Ref " & refData)

            ' Cleared on every selection; it becomes True again only when DisplayAssetReport
            ' succeeds. This keeps an earlier node's report from counting as printable.
            Me.ReportReadyToPrint = False
            CurrentAssetID = ""

            ToolTip1.RemoveAll() 'since there isn't any effect by setting the "Show Always" to false, remove all tooltips for the treeview for now
            ToolTip1.AutoPopDelay = 5000

            Me.AxWebBrowser1.Visible = False
            Me.lblContextMessage.Visible = False
            Me.UltraGrid1.Visible = False
            Select Case catTag
                Case "A"
                    'show assets
                    LoadGrid(refData)
                Case "W"
                    LoadGridWindowsSecurityCenter(refData)
                Case "B"
                    'show report
                    If m_IgnoreSelect Then
                        SetDefaultBackGround()
                    Else
                        If DisplayAssetReport(CInt(refData)) Then
                            ReportReadyToPrint = True
                        End If
                    End If
                Case "V"
                    If GenSoftwareLicenseReport(refData, Nothing) Then

                    Else
                        SetDefaultBackGround()
                    End If
                Case "v"
                    If a Is Nothing OrElse a.Count < 2 Then
                        Trace.WriteLine("frmMain.TreeSelect Arg count wrong!")
                        SetDefaultBackGround()
                        GoTo TidyUp
                    End If
                    ' The ArrayList tag carries the software ID in item 1 and the value passed as
                    ' the second report argument in item 2.
                    SID = CType(a.Item(1), String)
                    SR = CType(a.Item(2), String)
                    If Not GenSoftwareLicenseReport(SID, SR) Then
                        SetDefaultBackGround()
                    End If
                Case "I"
                    If GenSoftwareLicenseDetailReport(refData) Then

                    Else
                        SetDefaultBackGround()
                    End If
                Case "D"
                    Trace.WriteLine("frmMain. Domain: " & refData)
                    SetDefaultBackGround()

                ' Nothing is shown for this category, so all views stay hidden.
                Case "E"
                    'Enterprise Folder
                Case "S"
                    If m_IgnoreSelect Then
                        SetDefaultBackGround()
                    Else
                        ' Single quotes in refData are doubled so the DataTable filter stays a
                        ' valid string literal: "O'Neil" becomes 'O''Neil'.
                        dRows = Me.m_dtTreeAsset.Select("AssetID = '" & Replace(refData, "'", "''") & "'")
                        If dRows.Length > 0 Then
                            AID = dRows(0).Item(2)
                            If DisplayAssetReport(AID) Then
                                ReportReadyToPrint = True
                            End If
                        Else
                            SetDefaultBackGround()
                        End If
                    End If
                Case "M"
                    ' A right-clicked menu node skips ProcessTreeMenu entirely, so the popup
                    ' appears without the menu's content being loaded.
                    If m_IgnoreSelect Then
                        GoTo TidyUp
                    Else
                        Me.ProcessTreeMenu(refData, Me.UltraTree1.ActiveNode)
                    End If
                Case "N"
                    If GenOperatingSerialNumReport(UltraTree1.ActiveNode.Text, refData) Then
                    Else
                        SetDefaultBackGround()
                    End If
                Case "O"
                    If GenOperatingSystemReport(UltraTree1.ActiveNode.Text) Then

                    Else
                        SetDefaultBackGround()
                    End If
                Case "F"
                    If GenSoftwareFileMatchReport(a, UltraTree1.ActiveNode) Then

                    Else
                        SetDefaultBackGround()
                    End If
                Case "R"
                    If GenSoftwareRegReport(a, UltraTree1.ActiveNode) Then

                    Else
                        SetDefaultBackGround()
                    End If

                Case "G"
                    'query db for equipment information with GROUP_INFO.GROUP_CATEGORY_ID
                    'listed the same as FROM NODE_GENERAL_EQUIPMENT with refData(SFG)
                    LoadGridGenEquip(refData)

                Case "l"
                    If LinuxAssetSummary(refData, UltraTree1.ActiveNode) Then
                    Else
                        SetDefaultBackGround()
                    End If
                Case "m"
                    If MacAssetSummary(refData, UltraTree1.ActiveNode) Then
                    Else
                        SetDefaultBackGround()
                    End If
                Case "Q"
                    'ComputerRecords
                    SetDefaultBackGround()
                Case "q"
                    ' With an empty or missing query, nothing is run and all views stay hidden.
                    If refData IsNot Nothing AndAlso refData.Length > 0 Then
                        LoadAndRunSQLQuery(refData, False)
                    End If
                Case Else
                    Trace.WriteLine("Unknown category '" & catTag & "'")
                    SetDefaultBackGround()
            End Select

        Catch ex As Exception
            LogError("frmMain.TreeSelect", ex, False)
        End Try

TidyUp:
        ' Reached on every path, including early exits and caught exceptions. A right-click
        ' therefore suppresses only the one selection that follows it.
        m_IgnoreSelect = False
    End Sub


    ''' <summary>
    ''' Saves window position and size, the dock layout and the toolbar layout, then stops
    ''' background work. The inventory updater can cancel the close if an asset load is running; the
    ''' layout files are written before that check, so they are saved even when the close is
    ''' cancelled.
    ''' </summary>
    Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Trace.WriteLine("frmMain.frmMain_Closing")
        Dim si As System.Drawing.SizeF
        Dim f0 As IO.FileStream

        Try

            Trace.WriteLine("frmMain.frmMain_Closing Current Font '" & Me.Font.Name & "' Size " & Me.Font.Size)
            Trace.WriteLine("frmMain.frmMain_Closing Window size " & Me.Left & " " & Me.Top & " " & Me.Width & " " & Me.Height)
            ' Only position and size are stored; the font and auto-scale values are traced but not
            ' saved.
            UserSettings.Console_XPos = Me.Left
            UserSettings.Console_YPos = Me.Top

            si = Me.AutoScaleDimensions
            Trace.WriteLine("frmMain.frmMain_Closing Real size " & si.Width & " " & si.Height)

            Dim s0 As System.Drawing.Size = Me.AutoScaleBaseSize
            Trace.WriteLine("frmMain.frmMain_Closing size " & s0.Width & " " & s0.Height)
            UserSettings.Console_Height = Me.Height
            UserSettings.Console_Width = Me.Width
            Try
                ' FileMode.Create overwrites the previous layout, and Using closes the file even
                ' if SaveAsXML throws; failures are only traced.
                Using fs As FileStream = File.Open(UserSettings.UserBase & "\DockManager.xml", FileMode.Create)
                    UltraDockManager1.SaveAsXML(fs)
                End Using
            Catch ei As Exception
                Trace.WriteLine("frmMain.frmMain_Closing Err " & ei.Message)
            End Try

            'save toolbar info
            f0 = Nothing
            Try
                Dim tFilePath As String = UserSettings.UserBase

                ' The toolbar file goes in the folder returned by Path.GetDirectoryName for
                ' UserBase, not in UserBase itself where DockManager.xml is written.
                f0 = File.Open(Path.GetDirectoryName(tFilePath) & "\ToolBarInfo.xml", FileMode.Create)
                UltraToolbarsManager1.SaveAsXml(f0, True)
            Catch ex As Exception
                Trace.WriteLine("frmMain.frmMain_Closing Err " & ex.Message)
            Finally
                ' Closed in Finally so a failed save does not leave the file open.
                If f0 IsNot Nothing Then f0.Close()
            End Try


            'update db
            If Me.m_frmInventoryUpdate.IsLoadingAsset Then
                ' While an asset load is running, frmAppShutdown receives the updater and its
                ' result decides the close. Cancel sets e.Cancel and exits, skipping the remaining
                ' shutdown steps.
                Dim f As New frmAppShutdown
                f.AutoLoader = Me.m_frmInventoryUpdate
                Dim dres As DialogResult
                dres = f.ShowDialog(Me)
                If dres = Windows.Forms.DialogResult.Cancel Then
                    e.Cancel = True
                    Exit Sub
                End If
            Else
                ' No load in progress, so the updater is shut down directly without asking the
                ' user.
                Me.m_frmInventoryUpdate.Shutdown()
            End If

            'software resolutions
            Me.m_frmResolveSoftware.Shutdown()
            ' Runs after the inventory updater has been handled; a cancelled close never reaches
            ' this point.
            Me.m_frmAuditAssets.Shutdown()

            ' Subclassing of the browser window is stopped using the window found from the
            ' WebBrowser's handle.
            Me.m_IE.StopSubclass(Me.m_IE.IEFromhWnd(AxWebBrowser1.Handle))

        Catch ex As Exception
            Trace.WriteLine("frmMain.frmMain_Closing Err -> " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' After a system clock change, the licence details are recomputed and the window title is
    ''' reset to DefaultReportHeader.
    ''' </summary>
    Private Sub SystemTimeChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Trace.WriteLine("frmMain.SystemTimeChanged")
        SetLicenceDetails()
        Me.Text = DefaultReportHeader
    End Sub

    ''' <summary>
    ''' Startup work is deferred to the first idle event and done only once. Messages are posted
    ''' rather than sent, so they are handled after this method returns.
    ''' </summary>
    Private Sub RunOnIdle(ByVal sender As Object, ByVal e As System.EventArgs)
        'attempts to reduce the complications of running on startup
        If Me.m_RunOnIdle Then
            Me.m_RunOnIdle = False

            ' The first-ever run clears the flag and posts only message 1026, traced as
            ' WM_CREATENEWDB. Later runs post message 1025, traced as WM_REFRESH.
            If UserSettings.FirstTimeAppRun Then
                UserSettings.FirstTimeAppRun = False

                Trace.WriteLine("frmMain.RunOnIdle WM_CREATENEWDB called")
                API.PostMessage(Me.m_hWnd, WM_CREATENEWDB, 0, 0)
            Else
                Trace.WriteLine("frmMain.RunOnIdle WM_REFRESH called")
                API.PostMessage(Me.m_hWnd, WM_REFRESH, 0, 0)

                ' The minimize request is honoured once, and message 1028 is then not posted on
                ' this start.
                If Me.m_ShowAsMinimizeAtStartup Then
                    Me.m_ShowAsMinimizeAtStartup = False
                    Trace.WriteLine("frmMain.RunOnIdle Startup minimized")
                    Me.WindowState = FormWindowState.Minimized
                Else
                    API.PostMessage(Me.m_hWnd, 1028, 0, 0)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Only the Delete key on a node whose tag starts with "B" does anything. The rest of the tag
    ''' is converted with CInt: "B42" calls DeleteAsset(42), and a non-numeric rest throws and is
    ''' logged.
    ''' </summary>
    Private Sub UltraTree1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles UltraTree1.KeyDown
        Trace.WriteLine("frmMain.UltraTree1_KeyDown Key " & e.KeyData)
        Dim cmd As String = Nothing
        Dim a As System.Collections.ArrayList
        Dim tdata As String
        Try

            If UltraTree1.ActiveNode Is Nothing Then Exit Sub
            Dim obj As Object
            obj = UltraTree1.ActiveNode.Tag
            If obj Is Nothing Then Exit Sub


            ' Same tag decoding as in UltraTree1_MouseDown: a String, or an ArrayList whose first
            ' item is the tag.
            Select Case obj.GetType.Name
                Case "ArrayList" 'String
                    a = CType(obj, System.Collections.ArrayList)
                    cmd = CType(a.Item(0), String)
                Case "String"
                    cmd = CType(obj, String)
            End Select

            Trace.WriteLine("frmMain.UltraTree1_KeyDown Tag " & cmd)
            If cmd Is Nothing Then Exit Sub
            tdata = cmd.Substring(0, 1)
            cmd = cmd.Remove(0, 1)

            Select Case tdata
                Case "B"
                    If e.KeyData = Keys.Delete Then
                        DeleteAsset(CInt(cmd))
                    End If
            End Select

        Catch ex As Exception
            LogError("frmMain.UltraTree1_KeyDown", ex, False)
        End Try
    End Sub


    ''' <summary>
    ''' Asks for confirmation and deletes only on Yes. The background is cleared and the active node
    ''' moved off the record first, and the tree is refreshed afterwards.
    ''' </summary>
    Private Sub DeleteAsset(ByVal AID As Integer)

        Try
            Dim frm As New frmYesNo
            Dim dres As DialogResult

            Trace.WriteLine("frmMain.DeleteAsset AID " & AID)
            frm.Text = "Delete Records"
            frm.Message = "You are about to PERMANENTLY delete all information related to the selected record/s. Are you sure?"
            dres = frm.ShowDialog(Me)
            ' Lets pending window messages, such as repainting where the dialog was, run before
            ' the delete starts.
            Application.DoEvents()
            Select Case dres
                Case Windows.Forms.DialogResult.Yes
                    UltraTree1.ActiveNode = Me.nNodeComp
                    SetDefaultBackGround()
                    ' The inner Try logs a failed DeleteAID, so TreeRefresh still runs after it.
                    Try
                        DeleteAID(Me.m_db, AID, m_hWnd, True, False)
                    Catch ex As Exception
                        LogError("frmMain.DeleteAsset", ex, False)
                    End Try
                    TreeRefresh()
            End Select
        Catch ex As Exception
            LogError("frmMain.DeleteAsset", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Passes the clicked item's Key to Cmds, which decides what the item does.
    ''' </summary>
    Private Sub UltraExplorerBar1_ItemClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinExplorerBar.ItemEventArgs) Handles UltraExplorerBar1.ItemClick
        Cmds(e.Item.Key)
    End Sub
End Class
