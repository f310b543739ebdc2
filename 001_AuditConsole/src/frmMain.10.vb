Imports System.IO
Imports System.Data.OleDb
Imports System.Xml
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinToolbars
Imports System.DirectoryServices
Imports Infragistics.Shared
Imports AuditConsole.RegistryOps
Imports AuditConsole.Utils

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Private data"


#End Region

#Region "Groups"

    ''' <summary>
    ''' Asks GroupAssetIDsList for scanned assets only, so just assets with NetworkAudit = 1 are
    ''' audited, one AuditGroupAsset call per AssetID. On an empty list the user is told, the loop
    ''' does nothing and the tree is not refreshed.
    ''' </summary>
    Private Sub AuditGroupAssets(GroupID As Integer)
        Dim sAssetID As String
        Dim alGroupAssets As ArrayList
        alGroupAssets = GroupAssetIDsList(GroupID, True)
        If alGroupAssets.Count = 0 Then
            MessageBox.Show("There are no assets in this group available for remote audit.", "No assets")
        End If
        For Each sAssetID In alGroupAssets
            AuditGroupAsset(sAssetID)
        Next
        If alGroupAssets.Count > 0 Then
            TreeRefresh()
        End If
    End Sub

    ''' <summary>
    ''' Picks the first free default title, then inserts the group and adds its node under
    ''' UMyGroups. With stored titles "New group", "New group (1)", "New group (3)", the first two
    ''' candidates are taken, so "New group (2)" is used. With no matching rows the title is plain
    ''' "New group".
    ''' </summary>
    Private Sub CreateNewGroup()
        Dim sNewGroupTitle As String
        Dim sSQL As String
        Dim i As Integer
        Dim dtGroups As New DataTable
        sSQL = "SELECT UserGroups.[Title] FROM UserGroups WHERE UserGroups.[Title] LIKE 'New group%'" & _
         "ORDER BY UserGroups.[Title]"
        m_db.FillDataTable(sSQL, dtGroups)
        i = 0
        sNewGroupTitle = "New group"
        Dim bExit As Boolean = False
        ' Tries candidate names in turn and stops at the first one that no stored title matches.
        Do While i < dtGroups.Rows.Count And Not bExit
            bExit = dtGroups.Select(String.Format("Title = '{0}'", sNewGroupTitle)).Length = 0
            If Not bExit Then
                i = i + 1
                sNewGroupTitle = String.Format("New group ({0})", i)
            End If
        Loop
        Dim sCmd As String = String.Format("INSERT INTO UserGroups (Title) VALUES ('{0}')", sNewGroupTitle)
        m_db.ExecuteNonQuery(sCmd)
        ' The new GroupID is read back by title, which depends on the title chosen above being
        ' unique.
        Dim sScalar As String = String.Format("SELECT UserGroups.[GroupID] FROM UserGroups WHERE UserGroups.[Title] = '{0}'", sNewGroupTitle)
        Dim GroupID As Integer
        GroupID = m_db.ExecuteScalar(sScalar)
        ' The node loads its own data through m_db before it is shown in the tree.
        Dim nNewGrp As New NodeUserGroup(m_db, GroupID)
        nNewGrp.Load()
        UltraTree1.Nodes("UMyGroups").Nodes.Add(nNewGrp)
    End Sub

    ''' <summary>
    ''' Renaming only starts an in-place label edit on the active node; the new title is stored in
    ''' UltraTree1_AfterLabelEdit.
    ''' </summary>
    Private Sub RenameGroup(GroupID As Integer)
        UltraTree1.ActiveNode.BeginEdit()
    End Sub

    Private Sub UltraTree1_AfterLabelEdit(ByVal sender As Object, ByVal e As NodeEventArgs) Handles UltraTree1.AfterLabelEdit
        ' Only user group nodes persist an edited label, through SetTitle.
        If TypeOf (UltraTree1.ActiveNode) Is NodeUserGroup Then
            Dim nGroup As NodeUserGroup = UltraTree1.ActiveNode
            nGroup.SetTitle()
        End If
    End Sub

    ''' <summary>
    ''' Removes the group row, its hand-picked members and its property rules, then removes the
    ''' active tree node. The caller must therefore have this group's node active.
    ''' </summary>
    Private Sub DeleteGroup(GroupID As Integer)
        Dim sCmd As String = String.Format("DELETE FROM UserGroups WHERE UserGroups.[GroupID] = {0}", GroupID)
        m_db.ExecuteNonQuery(sCmd)
        Dim sGroupAssetsCmd As String = String.Format("DELETE FROM UserGroupAssets WHERE UserGroupAssets.[GroupID] = {0}", GroupID)
        m_db.ExecuteNonQuery(sGroupAssetsCmd)
        Dim sGroupPropCmd As String = String.Format("DELETE FROM UserGroupProperties WHERE UserGroupProperties.[GroupID] = {0}", GroupID)
        m_db.ExecuteNonQuery(sGroupPropCmd)
        UltraTree1.ActiveNode.Remove()
    End Sub

    ''' <summary>
    ''' Opens the group membership dialog bound to this database and group, and returns its result
    ''' to the caller.
    ''' </summary>
    Private Function LoadGroupProperties(GroupID As Integer) As DialogResult
        Dim frmGroupProp As New frmAddAssetsToGroup
        frmGroupProp.db = m_db
        frmGroupProp.GroupID = GroupID
        LoadGroupProperties = frmGroupProp.ShowDialog(Me)
    End Function


    ''' <summary>
    ''' Each row of dtGroupProperties is Field as "Table.Column", Operator, FieldValue and Type, and
    ''' every rule is joined with AND. A field such as "Hardware.CPU" pulls Hardware into the FROM
    ''' clause once, however many rules use it. Any exception returns an empty string instead of
    ''' SQL.
    ''' </summary>
    Private Function SQLLoadAssetsFromGroupPropertiesQuery(dtGroupProperties As DataTable, ScannedAssetsOnly As Boolean) As String
        Dim alGroupProperties As New Collection
        Dim lMemoAttributeName() As String
        Dim sCurrentMemoAttribute As String
        Dim i As Integer
        Dim sTable As String
        Dim sSQL As String = ""
        Dim drw As DataRow
        Dim sField As String
        Dim sOperator As String
        Dim nType As DBAccess.Data_Types
        Dim sFieldValue As String
        Dim ex As Exception
        Dim dtDate As Date
        Dim sFromTables As String
        Dim e As Exception
        SQLLoadAssetsFromGroupPropertiesQuery = ""
        Try
            sSQL = "SELECT Asset.AID AS AID, Asset.AssetID AS AssetID " & vbCrLf
            ' Asset is seeded under the key "ASSET", so rules on Asset columns never add a second
            ' Asset join.
            alGroupProperties.Add("ASSET", "ASSET", Nothing, Nothing)
            For Each drw In dtGroupProperties.Rows
                Dim sFld As String = drw(0)
                lMemoAttributeName = sFld.Split(".")
                Try
                    ' The Collection is keyed on the upper-cased table name, so a repeated table
                    ' raises a duplicate-key error, which is swallowed and leaves one entry.
                    alGroupProperties.Add(lMemoAttributeName(0), lMemoAttributeName(0).ToUpper)
                Catch ex
                End Try
            Next

            sSQL = sSQL & vbCrLf & "FROM "
            ' A count above one means at least one table besides Asset. Asset is then dropped from
            ' the list because it starts every join.
            If alGroupProperties.Count > 1 Then
                alGroupProperties.Remove("ASSET")
                i = 0
                sFromTables = Nothing
                For Each sTable In alGroupProperties
                    If i = 0 Then
                        ' With tables Hardware and Software this yields ((Asset LEFT JOIN Hardware
                        ' ON Hardware.AID = Asset.AID) LEFT JOIN Software ON Software.AID =
                        ' Asset.AID). Each further join wraps the previous expression in
                        ' parentheses.
                        sFromTables = " (Asset LEFT JOIN " & sTable & " ON " & sTable & ".AID = Asset.AID) " & vbCrLf
                    Else
                        sFromTables = "  (" & sFromTables & " LEFT JOIN " & sTable & " ON " & sTable & ".AID = Asset.AID)" & vbCrLf
                    End If
                    i = i + 1
                Next
                sSQL = sSQL & sFromTables
            Else
                sSQL = sSQL & "Asset"
            End If

            ' Here i counts conditions written, not rows read. A field without exactly one dot
            ' adds no condition, and if none is written there is no WHERE and no NetworkAudit
            ' filter.
            i = 0
            For Each drw In dtGroupProperties.Rows
                sField = drw(0)
                sOperator = drw(1)
                ' Single quotes are stripped from the value so it cannot end the string literal
                ' early.
                sFieldValue = CStr(drw(2)).Replace("'", "")
                nType = drw(3)
                lMemoAttributeName = sField.Split(".")
                If lMemoAttributeName.Length = 2 Then
                    If i = 0 Then
                        sSQL = sSQL & " WHERE "
                        If ScannedAssetsOnly Then
                            sSQL = sSQL & " Asset.NetworkAudit = 1 AND "
                        End If
                    Else
                        sSQL = sSQL & vbCrLf & "  AND "
                    End If
                    ' Values for this table and column are compared only after passing through
                    ' Utils.EnDeCrypt.
                    If lMemoAttributeName(0).ToUpper = "SWPACKAGEANDWIN32FOUNDFILES" AndAlso lMemoAttributeName(1).ToUpper = "CRYPACKAGE" Then
                        sFieldValue = Utils.EnDeCrypt(sFieldValue)
                    End If
                    Select Case nType
                        Case DBAccess.Data_Types.typeString
                            sSQL = sSQL & sField & " " & sOperator & " '"
                            ' Any operator ending in LIKE, such as NOT LIKE, turns the value into
                            ' a substring match. Operator LIKE with value Office gives "LIKE
                            ' '%Office%'".
                            If sOperator.EndsWith("LIKE") Then
                                sSQL = sSQL & "%" & sFieldValue & "%"
                            Else
                                sSQL = sSQL & sFieldValue
                            End If
                            sSQL = sSQL & "'"
                        Case DBAccess.Data_Types.typeDateTime
                            sSQL = sSQL & sField & " " & sOperator & " "
                            ' The date is taken from the raw column, not the quote-stripped text,
                            ' and formatted for the database by SQLDateFormat.
                            dtDate = drw(2)
                            sSQL = sSQL & Utils.SQLDateFormat(m_db, dtDate)
                        Case DBAccess.Data_Types.typeInt16, DBAccess.Data_Types.typeInt32, DBAccess.Data_Types.typeDecimal
                            ' A non-numeric value becomes NULL, so "= abc" is written as "= NULL".
                            If Not IsNumeric(sFieldValue) Then
                                sFieldValue = "NULL"
                            End If
                            sSQL = sSQL & sField & " " & sOperator & " " & sFieldValue
                    End Select
                    i = i + 1
                End If
            Next
            SQLLoadAssetsFromGroupPropertiesQuery = sSQL
        Catch e
            LogError("frmMain.SQLLoadAssetsFromGroupPropertiesQuery", e, False)
            SQLLoadAssetsFromGroupPropertiesQuery = ""
        End Try
    End Function

    ''' <summary>
    ''' Lists the hand-picked members through an implicit join of UserGroupAssets and Asset on AID.
    ''' For GroupID 5 the query ends in "UserGroupAssets.[GroupID] = 5", and ScannedAssetsOnly adds
    ''' "Asset.NetworkAudit = 1 AND" before it.
    ''' </summary>
    Private Function SQLLoadGroupAssetsQuery(GroupID As Integer, ScannedAssetsOnly As Boolean) As String
        Dim sSQL As String = "SELECT UserGroupAssets.[AID], Asset.AssetID AS AssetID FROM UserGroupAssets, Asset WHERE "
        If ScannedAssetsOnly Then
            sSQL = sSQL & "Asset.NetworkAudit = 1 AND "
        End If
        sSQL = sSQL & String.Format("Asset.AID = UserGroupAssets.AID AND UserGroupAssets.[GroupID] = {0}", GroupID)
        SQLLoadGroupAssetsQuery = sSQL
    End Function

    ''' <summary>
    ''' Returns the AIDs of the group as the union of rule matches and hand-picked members. The rule
    ''' query runs only when the group has rule rows. Any exception returns an empty list.
    ''' </summary>
    Private Function GroupAssetsList(GroupID As Integer, Optional ScannedAssetsOnly As Boolean = False) As ArrayList
        Dim AID As Integer
        Dim alGroupAssets As ArrayList
        Dim drw As DataRow
        Dim dtGroupProperties As DataTable
        Dim dtGroupAssets As DataTable
        Dim sSQL As String
        Dim ex As Exception
        Try
            dtGroupProperties = New DataTable
            dtGroupAssets = New DataTable
            alGroupAssets = New ArrayList
            sSQL = String.Format("SELECT UserGroupProperties.[Field],UserGroupProperties.[Operator],UserGroupProperties.[FieldValue],UserGroupProperties.[Type] FROM UserGroupProperties WHERE UserGroupProperties.[GroupID] = {0}", GroupID)
            m_db.FillDataTable(sSQL, dtGroupProperties)
            If dtGroupProperties.Rows.Count > 0 Then
                m_db.FillDataTable(SQLLoadAssetsFromGroupPropertiesQuery(dtGroupProperties, ScannedAssetsOnly), dtGroupAssets)
            End If
            ' Rule matches are copied out before the same table is filled with the members query.
            For Each drw In dtGroupAssets.Rows
                AID = drw("AID")
                alGroupAssets.Add(AID)
            Next
            m_db.FillDataTable(SQLLoadGroupAssetsQuery(GroupID, ScannedAssetsOnly), dtGroupAssets)
            For Each drw In dtGroupAssets.Rows
                AID = drw("AID")
                ' Boxed integers compare by value, so each AID appears once even when an asset
                ' both matches a rule and was picked by hand.
                If Not alGroupAssets.Contains(AID) Then
                    alGroupAssets.Add(AID)
                End If
            Next
            GroupAssetsList = alGroupAssets
        Catch ex
            GroupAssetsList = New ArrayList
        End Try

    End Function

    ''' <summary>
    ''' Runs the same two queries as GroupAssetsList but returns AssetID strings. Rows are read only
    ''' after both fills into the same table.
    ''' </summary>
    Private Function GroupAssetIDsList(GroupID As Integer, Optional ScannedAssetsOnly As Boolean = False) As ArrayList
        Dim sAssetID As String
        Dim alGroupAssets As ArrayList
        Dim drw As DataRow
        Dim dtGroupProperties As DataTable
        Dim dtGroupAssets As DataTable
        Dim sSQL As String
        Dim ex As Exception
        Try
            dtGroupProperties = New DataTable
            dtGroupAssets = New DataTable
            alGroupAssets = New ArrayList
            sSQL = String.Format("SELECT UserGroupProperties.[Field],UserGroupProperties.[Operator],UserGroupProperties.[FieldValue],UserGroupProperties.[Type] FROM UserGroupProperties WHERE UserGroupProperties.[GroupID] = {0}", GroupID)
            m_db.FillDataTable(sSQL, dtGroupProperties)
            If dtGroupProperties.Rows.Count > 0 Then
                m_db.FillDataTable(SQLLoadAssetsFromGroupPropertiesQuery(dtGroupProperties, ScannedAssetsOnly), dtGroupAssets)
            End If
            m_db.FillDataTable(SQLLoadGroupAssetsQuery(GroupID, ScannedAssetsOnly), dtGroupAssets)
            For Each drw In dtGroupAssets.Rows
                sAssetID = drw("AssetID").ToString
                alGroupAssets.Add(sAssetID)
            Next
            GroupAssetIDsList = alGroupAssets
        Catch ex
            GroupAssetIDsList = New ArrayList
        End Try

    End Function

#End Region

#Region "Favorites"

    ' FileName is the name of a file containing a SQL query - the purpose of this 
    ' function is to load that file in the ultragrid. If SelectEasyBuilderNode is 
    ' true, the "Easy Builder" node will be selected in treeview, otherwise the 
    ' content of this node will be shown with its query selected.
    Private Sub LoadAndRunSQLQuery(FileName As String, SelectEasyBuilderNode As Boolean)
        Trace.WriteLine("frmMain.LoadAndRunSQLQuery")
        Dim flSQL As System.IO.TextReader
        Dim sSavedQuery As String
        Dim sNewQuery As String
        Dim ex As Exception
        Try
            ' A file without the ##SQL# marker gets a header made of a ##TITLE# line, the file
            ' name as title and a ##SQL# line. For example, "C:\q\Top.sql" is shown with the title
            ' "Top". Files that already contain the marker go to RunQuery unchanged.
            flSQL = File.OpenText(FileName)
            sSavedQuery = flSQL.ReadToEnd
            flSQL.Close()
            sNewQuery = ""
            If sSavedQuery.IndexOf("##SQL#") = -1 Then
                sNewQuery = "##TITLE#" & vbCrLf
                sNewQuery = sNewQuery & Path.GetFileNameWithoutExtension(FileName) & vbCrLf
                sNewQuery = sNewQuery & "##SQL#" & vbCrLf
            End If
            RunQuery(sNewQuery & sSavedQuery, SelectEasyBuilderNode, True)
        Catch ex
            Trace.WriteLine("frmMain.LoadAndRunSQLQuery Err " & ex.Message)
            Dim frmLoadFailed As New frmShowMessage
            frmLoadFailed.Text = "Failed to load"
            frmLoadFailed.Message = ex.Message
            frmLoadFailed.ShowDialog(Me)
        End Try
    End Sub

#End Region

#Region "Report"

    ''' <summary>
    ''' Lists every asset of type GenEqpt with its fifteen general fields. When the HTML view button
    ''' is checked, the query goes to RunQuery with a "General equipment" title and the method
    ''' returns. Otherwise it is loaded into the grid for editing.
    ''' </summary>
    Private Sub GeneralEquipment()
        Trace.WriteLine("frmMain.GeneralEquipment")
        Try
            Dim butHTTML = CType(UltraToolbarsManager1.Tools("ID_HtmlView"), StateButtonTool)
            Dim sHeader As String = ""
            Dim sQuery As String = ""

            If butHTTML.Checked Then
                sHeader = "##TITLE#" & vbCrLf
                sHeader = sHeader & "General equipment" & vbCrLf
                sHeader = sHeader & "##SQL#" & vbCrLf
            End If

            ' The LEFT JOIN keeps GenEqpt assets that have no GeneralEqpt row, with their GE
            ' fields empty.
            sQuery = "SELECT Asset.AID as AID, Asset.[AssetID], GeneralEqpt.[GEField01], GeneralEqpt.[GEField02], GeneralEqpt.[GEField03], GeneralEqpt.[GEField04], GeneralEqpt.[GEField05], GeneralEqpt.[GEField06], GeneralEqpt.[GEField07], GeneralEqpt.[GEField08], GeneralEqpt.[GEField09], GeneralEqpt.[GEField10], GeneralEqpt.[GEField11], GeneralEqpt.[GEField12], GeneralEqpt.[GEField13], GeneralEqpt.[GEField14], GeneralEqpt.[GEField15] FROM  (Asset LEFT JOIN GeneralEqpt ON GeneralEqpt.AID = Asset.AID) WHERE Asset.AssetType = 'GenEqpt' ORDER BY Asset.[AssetID]"
            If sHeader.Length > 0 Then
                RunQuery(sHeader & sQuery, False, True)
                Exit Sub
            End If
            UltraGrid1.DisplayLayout.Appearance.ImageBackground = Nothing

            m_CurrentReport = sQuery
            m_Queries.Rows.Clear()
            m_Operations.Rows.Clear()
            Me.lblContextMessage.Visible = False
            AxWebBrowser1.Visible = False
            UltraGrid1.Visible = True

            ' The edit mode is set before the fill starts, and the fill reports back through
            ' SQLCmdComplete with the tag LoadGrid.2 and m_hWnd.
            m_RowEdit = RowEditMode.AddUpdateGenEquipSingleRow
            Dim dtAlias As DataTable = New DataTable
            m_db.FillDataTable(m_hWnd, sQuery, dtAlias, AddressOf SQLCmdComplete, "LoadGrid.2")
        Catch ex As Exception
            LogError("frmMain.GeneralEquipment", ex, False)
        End Try
    End Sub

#End Region

#Region "Import/Export tab"


#Region "Export assets"

#End Region

#Region "Converting XML file"
    ''' <summary>
    ''' Asks for a source XML file and then a target name, which defaults to the XML path with an
    ''' .inv extension. Cancelling either dialog writes nothing. LZW.Codec.Compress reads the XML
    ''' file and writes the INV file, and any error is only traced.
    ''' </summary>
    Private Sub XMLFileToInv()
        Dim sXMLFileName As String
        Dim sINVFileName As String
        Dim ex As Exception
        Try
            Dim XMLDlg As New OpenFileDialog
            Dim INVDlg As SaveFileDialog
            XMLDlg.CheckPathExists = True
            XMLDlg.CheckFileExists = True
            XMLDlg.DefaultExt = "xml"
            XMLDlg.Filter = "Inv Files|*.xml"
            XMLDlg.Title = "Select XML file name"
            XMLDlg.FilterIndex = 1
            XMLDlg.AddExtension = True
            XMLDlg.RestoreDirectory = True

            If Not XMLDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If

            sXMLFileName = XMLDlg.FileName

            INVDlg = New SaveFileDialog
            INVDlg.CheckPathExists = True
            INVDlg.CheckFileExists = False
            INVDlg.DefaultExt = "inv"
            INVDlg.Filter = "Inv Files|*.inv"
            INVDlg.Title = "Select INV file name"
            INVDlg.FilterIndex = 1
            INVDlg.AddExtension = True
            INVDlg.FileName = System.IO.Path.ChangeExtension(sXMLFileName, ".inv")
            INVDlg.RestoreDirectory = True
            If Not INVDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If

            sINVFileName = INVDlg.FileName

            Dim invCodec As New LZW.Codec
            invCodec.Compress(sXMLFileName, sINVFileName)

        Catch ex
            Trace.WriteLine("frmMain.XMLFileToInv Err " & ex.Message)
        End Try
    End Sub

#End Region

#Region "Deleting assets"

    ''' <summary>
    ''' Runs only when the active node is of type "M" for one of the three computer record tables
    ''' and grid rows are selected. It collects the AssetID cell text of each selected row and
    ''' deletes after a Yes answer.
    ''' </summary>
    Private Sub DeleteSelectedAssets()

        Dim ultRow As UltraGridRow
        Dim sNodeType As String
        Dim dtResults As DataTable
        Dim frmDeleteRecords As frmDeleteAllAssets
        Dim frmYesOrNo As frmYesNo
        Dim response As DialogResult
        Dim sTable As String
        Dim alAssets As ArrayList
        Dim ex As Exception
        Try
            sTable = ""
            sNodeType = GetActiveNodeInfo(sTable, Nothing)
            If Not sNodeType = "M" Then
                Exit Sub
            End If
            If Not sTable = "Win32ComputerRecords" AndAlso _
                Not sTable = "MacComputerRecords" AndAlso _
                Not sTable = "LinuxComputerRecords" Then
                Exit Sub
            End If
            If UltraGrid1.Selected.Rows.Count = 0 Then
                Exit Sub
            End If
            alAssets = New ArrayList
            dtResults = m_CurrentDS.Tables(0)
            For Each ultRow In UltraGrid1.Selected.Rows
                alAssets.Add(ultRow.Cells("AssetID").Text)
            Next
            frmYesOrNo = New frmYesNo()
            frmYesOrNo.Text = "Delete Records"
            frmYesOrNo.Message = "You are about to PERMANENTLY delete the selected assets information records. Are you sure?"
            response = frmYesOrNo.ShowDialog(Me)
            ' Lets the form handle pending messages, such as repainting where the dialog was,
            ' before the deletion work starts.
            Application.DoEvents()
            If Not response = DialogResult.Yes Then
                Exit Sub
            End If
            ' The tree moves to nNodeComp before deletion, and TreeRefresh afterwards reloads the
            ' tree.
            UltraTree1.ActiveNode = nNodeComp
            SetDefaultBackGround()
            frmDeleteRecords = New frmDeleteAllAssets
            frmDeleteRecords.Main_hWnd = m_hWnd
            frmDeleteRecords.db = m_db
            frmDeleteRecords.ToDeleteList = alAssets
            frmDeleteRecords.ShowDialog(Me)
            TreeRefresh()
        Catch ex
            LogError("frmMain.DeleteSelectedAssets", ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' Deletes every asset record after a Yes answer. The deletion dialog gets no ToDeleteList
    ''' here. The shared failed-audit list is cleared once the dialog closes.
    ''' </summary>
    Private Sub DeleteAllAssets()

        Dim frmDeleteRecords As frmDeleteAllAssets
        Dim frmYesOrNo As New frmYesNo()
        Dim response As DialogResult
        frmYesOrNo.Text = "Delete Records"
        frmYesOrNo.Message = "You are about to PERMANENTLY delete all asset information records. Are you sure?"
        response = frmYesOrNo.ShowDialog(Me)
        Application.DoEvents()
        If response = DialogResult.Yes Then
            UltraTree1.ActiveNode = nNodeComp
            SetDefaultBackGround()
            frmDeleteRecords = New frmDeleteAllAssets
            frmDeleteRecords.Main_hWnd = m_hWnd
            frmDeleteRecords.db = m_db
            frmDeleteRecords.ShowDialog(Me)
            frmAuditAssets.FailedAssetList.Clear()
            TreeRefresh()
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Internet Explorer page setup under HKCU holds the header and footer that WebBrowser printing
    ''' uses. The current values are saved, replaced with the report header and a page footer, and
    ''' restored two seconds after printing or previewing. If the key cannot be opened, printing
    ''' uses the existing settings.
    ''' </summary>
    Private Sub IEPrintOrPreview(PrintRequired As Boolean)
        Trace.WriteLine("frmMain.IEPrintOrPreview " & PrintRequired)
        Dim defaultBrowser As Microsoft.Win32.RegistryKey = Nothing
        Dim sFooter As String
        Dim sHeader As String
        Dim ex As Exception
        Try
            defaultBrowser = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Internet Explorer\PageSetup", True)
        Catch ex
            Trace.WriteLine("frmMain.IEPrintOrPreview Err " & ex.Message)
        End Try
        ' Save the header and footer
        sHeader = Nothing
        sFooter = Nothing
        If Not defaultBrowser Is Nothing Then
            sHeader = defaultBrowser.GetValue("header")
            Trace.WriteLine("frmMain.IEPrintOrPreview Header '" & sHeader & "'")

            sFooter = defaultBrowser.GetValue("footer")
            Trace.WriteLine("frmMain.IEPrintOrPreview Footer '" & sFooter & "'")
        End If

        Try
            If Not defaultBrowser Is Nothing Then
                defaultBrowser.SetValue("header", DefaultReportHeader)
                ' &p and &P are page setup codes replaced by the current page number and the page
                ' count.
                defaultBrowser.SetValue("footer", "&bPage &p of &P")
            End If

            Try
                If PrintRequired Then
                    AxWebBrowser1.Print()
                Else
                    AxWebBrowser1.ShowPrintPreviewDialog()
                End If
            Catch
                Dim frmNoPrintersAvailable As New frmShowMessage
                frmNoPrintersAvailable.Text = "Print"
                frmNoPrintersAvailable.Message = "No printers installed"
                frmNoPrintersAvailable.ShowDialog(Me)
            End Try

            Application.DoEvents()
            ' Wait for a few seconds, this gives time to the 
            ' browser before to reset previous headers and footers
            Threading.Thread.Sleep(2000)

            If Not defaultBrowser Is Nothing Then
                If sHeader Is Nothing Then
                    defaultBrowser.DeleteValue("header", False)
                Else
                    defaultBrowser.SetValue("header", sHeader)
                End If
                If sFooter Is Nothing Then
                    defaultBrowser.DeleteValue("footer", False)
                Else
                    defaultBrowser.SetValue("footer", sFooter)
                End If
            End If
        Catch ex
            LogError("frmMain.IEPrintOrPreview", ex, False)
        End Try
        If Not defaultBrowser Is Nothing Then
            defaultBrowser.Close()
        End If
    End Sub


#End Region

#Region "Feedback Loop"

#End Region

End Class
