Imports System.Data.OleDb
Imports System.Threading.Thread
Imports GALRERIA.Debug
Imports GALRERIA.Logging
Imports GALRERIA.VB.Dialog
Imports GALRERIA.VB.FileDirectory
Imports GALRERIA.VB.Login
Imports GALRERIA.VB.Strings
Imports GALRERIA.Win.Controls
Imports GALRERIA.Win.Controls.Dialog
Imports GALRERIA.Win.Controls.Forms
Imports GALRERIA.Win.Login
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinToolbars
Imports LicDecode
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports Infragistics.Win.UltraWinStatusBar
Imports Infragistics.Win.UltraWinDock
Imports Infragistics.Win.UltraWinTabControl
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "DECLARATIONS"
    Private m_PrintHeaderImage As Drawing.Image
    Private m_PrintFooterImage As Drawing.Image

#End Region

    ''' <summary>
    ''' The active node's Tag is either a string or an ArrayList whose first item is that string;
    ''' its first character selects the category and the rest is the key, so "B17" gives category
    ''' "B" and key "17".
    ''' </summary>
    Private Sub UltraTree1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraTree1.DoubleClick
        Dim strAssetNode As String = Nothing

        Try

            Dim node As Infragistics.Win.UltraWinTree.UltraTreeNode
            node = UltraTree1.ActiveNode
            If node Is Nothing Then
                Exit Sub
            End If

            Dim oTag As Object = UltraTree1.ActiveNode.Tag
            If oTag Is Nothing Then
                Exit Sub
            End If

            ' Matches on the runtime type name; any other Tag type leaves strAssetNode as Nothing,
            ' and the handler exits at the next check.
            Select Case oTag.GetType.Name
                Case "ArrayList"
                    Dim al As ArrayList = CType(oTag, ArrayList)
                    strAssetNode = CStr(al(0))
                Case "String"
                    strAssetNode = CType(oTag, String)
            End Select

            Trace.WriteLine("frmMain.UltraTree1_DoubleClick Tag " & strAssetNode)

            If strAssetNode Is Nothing Then Exit Sub
            ' An empty tag string makes Substring throw; the Catch below logs it and nothing else
            ' happens.
            Dim Catagory As String = strAssetNode.Substring(0, 1)
            strAssetNode = strAssetNode.Remove(0, 1)

            ' Categories A, W, D, F and R take no action on double-click here.
            Select Case Catagory
                Case "A"

                Case "W"

                ' Acts only on a leaf node: the key is looked up as an AID and the tree jumps to
                ' the asset by its AssetID, passing an empty string when AssetID is null; a node
                ' with children falls through and does nothing.
                Case "B"
                    If node.Nodes.Count = 0 Then
                        Dim rows() As DataRow = m_dtTreeAsset.Select("AID = '" & strAssetNode & "'")
                        If rows.Length > 0 Then
                            Dim AssetID As String
                            If rows(0).IsNull("AssetID") Then
                                AssetID = ""
                            Else
                                AssetID = CType(rows(0)("AssetID"), String)
                            End If
                            GoToAssetNode(AssetID)
                        End If
                        Exit Sub
                    End If

                Case "D"

                Case "S"
                    ' Here the key is an AssetID; when it is not in the asset table the machine is
                    ' audited now, and the tree is rebuilt so the new node can be selected.
                    Dim rows() As DataRow = m_dtTreeAsset.Select("AssetID = '" & strAssetNode & "'")
                    If rows.Length = 0 Then ' Newly Audited
                        m_AssetNodeToSelectOnTreeRefresh = AuditAsset(strAssetNode)
                        TreeRefresh()
                        Exit Sub
                    End If
                    GoToAssetNode(strAssetNode)

                ' Menu entries map a key to a command ID run through Cmds; unmatched keys are
                ' ignored.
                Case "M"
                    Select Case strAssetNode
                        Case "EasyBuilderQuery"
                            Cmds("ID_EasyBuilder")
                    End Select

                Case "F"

                Case "R"


                Case Else
                    Trace.WriteLine("Unknown category '" & Catagory & "'")

            End Select


        Catch ex As Exception
            LogError("frmMain.UltraTree1_DoubleClick", ex, False)
        End Try

    End Sub

    Private Sub AuditAssets()
        Trace.WriteLine("frmMain.AuditAssets")
        Try
            ' Resource enumeration, adding to the tree and the status update run in this order and
            ' only when the scan node is empty.
            If rMyNetworkScan.Nodes.Count = 0 Then
                UpdateNetworkResources()
                NetworkResourceToTree()
                UpdateNetworkStatus()
            End If
            Trace.WriteLine("frmMain.AuditAssets Call Audit network assets")
            ' ShowDialog blocks until the audit form closes, so its DialogResult is final when
            ' read on the next lines.
            m_frmAuditAssets.ShowDialog(Me)
            Trace.WriteLine("frmMain.AuditAssets Audit network assets closed")
            ' Yes opens the remote audit options instead of refreshing the tree; any other result
            ' rebuilds the tree to show what was audited.
            If m_frmAuditAssets.DialogResult = DialogResult.Yes Then
                Cmds("ID_RemoteAuditOptions")
            Else
                TreeRefresh()
            End If
        Catch ex As Exception
            LogError("frmMain.AuditAssets", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Builds page settings from the saved user settings; when no paper size or source name
    ''' matches, the values a new PageSettings starts with are kept.
    ''' </summary>
    Private Function GetPageSettings() As PageSettings
        Trace.WriteLine("frmMain.GetPageSettings")
        GetPageSettings = New PageSettings
        With GetPageSettings
            Try
                ' PageSettings margins are in hundredths of an inch, so the stored margins are
                ' read in those units.
                .Margins.Left = UserSettings.Page_MarginLeft
                .Margins.Right = UserSettings.Page_MarginRight
                .Margins.Top = UserSettings.Page_MarginTop
                .Margins.Bottom = UserSettings.Page_MarginBottom
                Dim PD As New PrintDocument
                ' Paper sizes come from a new PrintDocument, which lists those of the default
                ' printer.
                Dim PSC As PrinterSettings.PaperSizeCollection = PD.PrinterSettings.PaperSizes
                ' The first paper size whose name matches wins.
                For Each PS As PaperSize In PSC
                    If PS.PaperName = UserSettings.Page_PagerSize Then
                        .PaperSize = PS
                        Exit For
                    End If
                Next
                Dim PSrCC As PrinterSettings.PaperSourceCollection = .PrinterSettings.PaperSources
                ' There is no Exit For here, so when several sources share the name the last one
                ' is used.
                For Each Pbin As PaperSource In PSrCC
                    If Pbin.SourceName = UserSettings.Page_PaperSource Then
                        .PaperSource = Pbin
                    End If
                Next
                .Landscape = UserSettings.Page_Landscape
                ' On success the configured object is returned here; on an exception it is logged
                ' and the partly configured object is still returned through the function name.
                Exit Function
            Catch ex As Exception
                LogError("frmMain.GetPageSettings", ex, False)
            End Try
        End With
    End Function

    Private Sub UltraGrid1_InitializePrint(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CancelablePrintEventArgs) Handles UltraGrid1.InitializePrint
        Trace.WriteLine("frmMain.UltraGrid1_InitializePrint")
        Try
            ' Print and print preview share this layout, so the preview matches the printed page.
            SetupPrinterPageLayout(e.DefaultLogicalPageLayoutInfo, e.PrintDocument)
        Catch ex As Exception
            LogError("frmMain.UltraGrid1_InitializePrint", ex, False)
        End Try
    End Sub

    Private Sub UltraGrid1_InitializePrintPreview(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CancelablePrintPreviewEventArgs) Handles UltraGrid1.InitializePrintPreview
        Trace.WriteLine("frmMain.UltraGrid1_InitializePrintPreview")
        Try
            SetupPrinterPageLayout(e.DefaultLogicalPageLayoutInfo, e.PrintDocument)
        Catch ex As Exception
            LogError("frmMain.UltraGrid1_InitializePrintPreview", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Applies page settings, then the header, then the footer. A demo footer replaces any user
    ''' footer. Each band is shown only when required and its setting is non-empty; otherwise its
    ''' height is 0, which hides it.
    ''' </summary>
    Private Sub SetupPrinterPageLayout(ByRef lpli As LogicalPageLayoutInfo, ByRef pd As Printing.PrintDocument)
        Trace.WriteLine("frmMain.SetupPrinterPageLayout")
        Try
            pd.DefaultPageSettings = GetPageSettings() ' Set printer settings
            lpli.FitWidthToPages = UserSettings.Page_FitWidthToPages
            ' Page_HeaderText holds either caption text or an image path, so the Length check
            ' covers both modes.
            If UserSettings.Page_HeaderRequired AndAlso UserSettings.Page_HeaderText.Length > 0 Then
                lpli.PageHeaderHeight = UserSettings.Page_MarginHeader
                If UserSettings.Page_HeaderTextReq Then ' Is Text
                    lpli.PageHeader = UserSettings.Page_HeaderText
                    lpli.PageHeaderAppearance.FontData.SizeInPoints = 14
                    lpli.PageHeaderAppearance.TextHAlign = UserSettings.Page_HeaderHAlign
                    lpli.PageHeaderAppearance.TextVAlign = UserSettings.Page_HeaderVAlign
                Else ' Assume is Image path
                    ' When the image file is missing, the header band keeps its height and border
                    ' but stays blank.
                    If File.Exists(UserSettings.Page_HeaderText) Then
                        lpli.PageHeaderAppearance.ImageBackground = LoadPageImage(UserSettings.Page_HeaderText, m_PrintHeaderImage)
                        lpli.PageHeaderAppearance.ImageBackgroundStyle = ImageBackgroundStyle.Stretched
                    End If
                End If
                lpli.PageHeaderBorderStyle = UIElementBorderStyle.Solid
            Else
                lpli.PageHeaderHeight = 0
            End If
            ' The demo footer ignores the user footer settings but still takes its height from
            ' Page_MarginFooter.
            If IsDemo Then ' DEMO footer text
                lpli.PageFooter = "Unlicenced DEMO - Page <#> "
                lpli.PageFooterHeight = UserSettings.Page_MarginFooter
                lpli.PageFooterAppearance.TextHAlign = HAlign.Right
                lpli.PageFooterAppearance.TextVAlign = VAlign.Middle
                lpli.PageFooterAppearance.FontData.SizeInPoints = 14
                lpli.PageFooterBorderStyle = UIElementBorderStyle.Solid
                Dim a As System.Reflection.Assembly = Me.GetType().Module.Assembly
                ' The background comes from an embedded resource; if that resource is absent the
                ' stream is Nothing, FromStream throws, and the Catch skips the remaining steps,
                ' including the clipping override.
                lpli.PageFooterAppearance.ImageBackground = Drawing.Image.FromStream(a.GetManifestResourceStream("AuditConsole.Background.gif"))
                lpli.PageFooterAppearance.ImageBackgroundStyle = ImageBackgroundStyle.Stretched
            Else
                If UserSettings.Page_FooterRequired AndAlso UserSettings.Page_FooterText.Length > 0 Then
                    lpli.PageFooterHeight = UserSettings.Page_MarginFooter
                    If UserSettings.Page_FooterTextReq Then
                        lpli.PageFooter = UserSettings.Page_FooterText
                        lpli.PageFooterAppearance.TextHAlign = UserSettings.Page_FooterHAlign
                        lpli.PageFooterAppearance.TextVAlign = UserSettings.Page_FooterVAlign
                        lpli.PageFooterAppearance.FontData.SizeInPoints = 14
                    Else ' Is Image path
                        ' As with the header, a missing footer image leaves an empty bordered band
                        ' of the configured height.
                        If File.Exists(UserSettings.Page_FooterText) Then
                            lpli.PageFooterAppearance.ImageBackground = LoadPageImage(UserSettings.Page_FooterText, m_PrintFooterImage)
                            lpli.PageFooterAppearance.ImageBackgroundStyle = ImageBackgroundStyle.Stretched
                        End If
                    End If
                    lpli.PageFooterBorderStyle = UIElementBorderStyle.Solid
                Else : lpli.PageFooterHeight = 0
                End If
            End If
            lpli.ClippingOverride = ClippingOverride.Yes
        Catch ex As Exception
            LogError("frmMain.SetupPrinterPageLayout", ex, False)
        End Try
    End Sub

    Private Shared Function LoadPageImage(ByVal path As String, ByRef current As Drawing.Image) As Drawing.Image
        Dim loaded As Drawing.Image
        Using img As Drawing.Image = Drawing.Image.FromFile(path)
            loaded = New Drawing.Bitmap(img)
        End Using
        If current IsNot Nothing Then current.Dispose()
        current = loaded
        Return current
    End Function

    ''' <summary>
    ''' Writes the edited grid row straight to the database with SQL, by the mode the grid loader
    ''' stored in m_RowEdit. In the card layouts each grid row is one field: cell 1 holds the value
    ''' and the row index picks the real column name from m_CardViewRealNames.
    ''' </summary>
    Private Sub UltraGrid1_BeforeRowUpdate(ByVal sender As Object, ByVal e As CancelableRowEventArgs) Handles UltraGrid1.BeforeRowUpdate
        Trace.WriteLine("frmMain.UltraGrid1_BeforeRowUpdate RowEditMode " & m_RowEdit.ToString)
        Try
            Select Case m_RowEdit
                ' In single-row add mode the row is only checked; a blank AssetID in cell 1
                ' cancels the update, so the row stays in edit.
                Case RowEditMode.AddUpdateGenEquipSingleRow
                    Dim AssetID As String = e.Row.Cells(1).Text
                    If AssetID Is Nothing OrElse AssetID.Trim.Length = 0 Then
                        Dim msgIDForm As New frmShowMessage
                        Trace.WriteLine("frmMain.UltraGrid1_BeforeRowUpdate Exception")
                        msgIDForm.Text = "AuditConsole"
                        msgIDForm.Message = "AssetID not set"
                        msgIDForm.ShowDialog(Me)
                        e.Cancel = True
                    End If
                    Exit Sub


                ' The tag's text before the first comma is the AID, so "42,x" gives 42; a tag with
                ' no comma makes Substring throw, which is logged.
                Case RowEditMode.UpdateAdmin

                    Dim tag As String = Nothing
                    Dim cat As String = GetActiveNodeInfo(tag, Nothing)
                    If cat Is Nothing Then Exit Sub

                    Select Case cat

                        Case "A"
                            Dim nComma As Int32 = tag.IndexOf(",")
                            Dim nAID As Int32 = CType(tag.Substring(0, nComma), Int32)

                            Dim index As Int32 = e.Row.Index
                            ' An index past the end of the names list is only traced; nothing is
                            ' written.
                            If index >= m_CardViewRealNames.Count Then
                                Trace.WriteLine("frmMain.UltraGrid1_BeforeRowUpdate Err index " & index & " RealNames " & m_CardViewRealNames.Count)
                            Else
                                ' Single quotes are doubled inside the literal, so for index 2
                                ' mapped to Location and the value Room 'B', the SQL is UPDATE
                                ' Admin SET Location = 'Room ''B''' WHERE AID = 42.
                                Dim strSQL As String = "UPDATE Admin SET " & CStr(m_CardViewRealNames(index)) & " = '" & e.Row.Cells(1).Text.Replace("'", "''") & "' WHERE AID = " & nAID
                                m_db.ExecuteNonQuery(strSQL)
                                m_CurrentDS.AcceptChanges()
                            End If
                    End Select
                Case RowEditMode.UpdateUserDefined
                    Dim tag As String = Nothing
                    Dim cat As String = GetActiveNodeInfo(tag, Nothing)
                    If cat Is Nothing Then Exit Sub

                    Select Case cat

                        Case "A"
                            Dim nComma As Int32 = tag.IndexOf(",")
                            Dim nAID As Int32 = CType(tag.Substring(0, nComma), Int32)

                            Dim index As Int32 = e.Row.Index
                            If index >= m_CardViewRealNames.Count Then
                                Trace.WriteLine("frmMain.UltraGrid1_BeforeRowUpdate Err index " & index & " RealNames " & m_CardViewRealNames.Count)
                            Else
                                Dim strSQL As String = "UPDATE UserDefined SET " & CStr(m_CardViewRealNames(index)) & " = '" & e.Row.Cells(1).Text.Replace("'", "''") & "' WHERE AID = " & nAID
                                Dim ret As String = m_db.ExecuteNonQuery(strSQL)
                                ' A result of "0" or Nothing means no UserDefined row exists for
                                ' this AID; an empty row is inserted and the same UPDATE is run
                                ' again, giving an upsert.
                                If ret Is Nothing OrElse ret = "0" Then ' No records updated so we'll try inserting a new one
                                    m_db.ExecuteNonQuery("INSERT INTO UserDefined (AID) VALUES (" & nAID & ")")
                                    m_db.ExecuteNonQuery(strSQL)
                                End If
                                m_CurrentDS.AcceptChanges()
                            End If
                    End Select
                Case RowEditMode.UpdateGenEquipMultiRow
                    Dim strSQL As String = Nothing
                    ' Every row belongs to one asset, so the AID is read from the first row of the
                    ' loaded table.
                    Dim AID As Int32 = CInt(m_CurrentDS.Tables(0).Rows(0).Item("AID"))
                    Trace.WriteLine("frmMain.UltraGrid1_BeforeRowUpdate AID " & AID)
                    ' Row 0 is the AssetID, which lives in the Asset table rather than
                    ' GeneralEqpt, and its tree label is renamed to match.
                    If e.Row.Index = 0 Then
                        Dim strAssetID As String = e.Row.Cells(1).Text
                        strSQL = "UPDATE Asset SET AssetID = '" & strAssetID.Replace("'", "''") & "' WHERE AID = " & AID

                        Dim nodea As Infragistics.Win.UltraWinTree.UltraTreeNode
                        For Each nodea In nNodeGen.Nodes
                            ' Drops the category letter and parses the rest as the AID; a
                            ' non-numeric tag throws and is logged.
                            Dim strTagID As String = CStr(nodea.Tag).Substring(1)
                            Dim idAssetID As Int32 = Int32.Parse(strTagID)
                            If AID = idAssetID Then
                                nodea.Text = strAssetID
                                Exit For
                            End If
                        Next

                    Else
                        Dim index As Int32 = e.Row.Index
                        If index >= m_CardViewRealNames.Count Then
                            Trace.WriteLine("frmMain.UltraGrid1_BeforeRowUpdate Err index " & index & " RealNames " & m_CardViewRealNames.Count)
                        Else
                            ' Other rows map to GeneralEqpt columns, using the same
                            ' insert-then-update path when no row exists for the AID.
                            strSQL = "UPDATE GeneralEqpt SET " & CStr(m_CardViewRealNames(index)) & " = '" & e.Row.Cells(1).Text.Replace("'", "''") & "' WHERE AID = " & AID
                            Dim ret As String = m_db.ExecuteNonQuery(strSQL)
                            If ret = "0" Then ' No records updated so we'll try inserting a new one
                                m_db.ExecuteNonQuery("INSERT INTO GeneralEqpt(AID) VALUES(" & AID & ")")
                                m_db.ExecuteNonQuery(strSQL)
                            End If
                            m_CurrentDS.AcceptChanges()
                        End If
                    End If
                    m_db.ExecuteNonQuery(strSQL)
                    m_CurrentDS.AcceptChanges()
            End Select

        Catch ex As Exception
            LogError("frmMain.UltraGrid1_BeforeRowUpdate", ex, False)
        End Try


    End Sub

    ''' <summary>
    ''' The HtmlView toggle chooses the output: checked sends a titled prompt plus the query to
    ''' RunQuery; unchecked shows the grid, sets the multi-row edit mode used by BeforeRowUpdate,
    ''' and fills it asynchronously.
    ''' </summary>
    Private Sub LoadGridGenEquip(ByVal aid As String)
        Trace.WriteLine("frmMain.LoadGridGenEquip '" & aid & "'")

        Try
            Dim tool As StateButtonTool = CType(UltraToolbarsManager1.Tools("ID_HtmlView"), StateButtonTool)
            Dim strPrompt As String = ""
            Dim strSQL As String = ""

            If tool.Checked Then ' HTML Mode
                ' The AID is joined into the filter and the SQL unquoted, so it must be numeric
                ' text.
                Dim rowsArray() As DataRow = m_dtTreeAsset.Select("AID=" & aid)
                Dim assetID As String = "Unknown"
                ' Only exactly one matching row supplies the title; zero or several matches leave
                ' "Unknown".
                If rowsArray.Length = 1 AndAlso rowsArray(0).IsNull("AssetID") = False Then
                    assetID = CType(rowsArray(0).Item(0), String)
                End If

                ' The prompt is a "##TITLE#" marker line, the title, a "##SQL#" marker line, and
                ' then the SQL text appended after it.
                strPrompt = "##TITLE#" & vbCrLf
                strPrompt = strPrompt & assetID & vbCrLf
                strPrompt = strPrompt & "##SQL#" & vbCrLf
            End If

            ' The LEFT JOIN still returns an asset with no GeneralEqpt row, its GE fields null,
            ' and ORDER BY 2 sorts by the AssetID column position.
            strSQL = "SELECT Asset.AID as AID, Asset.[AssetID], GeneralEqpt.[GEField01], GeneralEqpt.[GEField02], " & _
                "GeneralEqpt.[GEField03], GeneralEqpt.[GEField04], GeneralEqpt.[GEField05], GeneralEqpt.[GEField06], " & _
                "GeneralEqpt.[GEField07], GeneralEqpt.[GEField08], GeneralEqpt.[GEField09], GeneralEqpt.[GEField10], " & _
                "GeneralEqpt.[GEField11], GeneralEqpt.[GEField12], GeneralEqpt.[GEField13], GeneralEqpt.[GEField14], " & _
                "GeneralEqpt.[GEField15] " & _
                "FROM  (Asset LEFT JOIN GeneralEqpt ON GeneralEqpt.AID = Asset.AID) " & _
                "WHERE Asset.AID = " & aid & " AND Asset.AssetType = 'GenEqpt' ORDER BY 2"

            If tool.Checked Then
                Dim retStr As String = RunQuery(strPrompt & strSQL, False, True)
            Else
                UltraGrid1.DisplayLayout.Appearance.ImageBackground = Nothing
                m_CurrentReport = strSQL
                ' Query and operation lists are cleared so nothing from the previous view remains.
                m_Queries.Rows.Clear()
                m_Operations.Rows.Clear()
                lblContextMessage.Visible = False
                AxWebBrowser1.Visible = False
                UltraGrid1.Visible = True
                ' Set before the fill starts, so edits to the new rows go through the
                ' UpdateGenEquipMultiRow path.
                m_RowEdit = frmMain.RowEditMode.UpdateGenEquipMultiRow
                Dim dt As New DataTable
                ' The fill runs asynchronously; results arrive through SQLCmdComplete under the
                ' "LoadGrid.2" identifier rather than in dt here.
                m_db.FillDataTable(m_hWnd, strSQL, dt, AddressOf SQLCmdComplete, "LoadGrid.2", Nothing, Nothing, Nothing, Nothing)
            End If
        Catch ex As Exception
            LogError("frmMain.LoadGridGenEquip", ex, False)
        End Try
    End Sub

    Private Sub UltraGrid1_InitializeLogicalPrintPage(ByVal sender As Object, ByVal e As CancelableLogicalPrintPageEventArgs) Handles UltraGrid1.InitializeLogicalPrintPage
        Trace.WriteLine("frmMain.UltraGrid1_InitializeLogicalPrintPage")
    End Sub

    Private Sub UltraGrid1_BeforePrint(ByVal sender As Object, ByVal e As CancelablePrintEventArgs) Handles UltraGrid1.BeforePrint
        Trace.WriteLine("frmMain.UltraGrid1_BeforePrint")
    End Sub

    Private Sub StartAssetTableMapThread()
        Trace.WriteLine("frmMain.StartAssetTableMapThread")
        Dim AssetTableMapThread As New Threading.Thread(AddressOf CacheAssetTableMapThread)
        AssetTableMapThread.Name = "Cache Asset Table Map"
        AssetTableMapThread.Start()
    End Sub

    ''' <summary>
    ''' Reads each distinct table name from ctlAssetTableMap and calls TableSchema for it; the
    ''' schema tables are local to the loop and are not kept here.
    ''' </summary>
    Private Sub CacheAssetTableMapThread()
        Try
            Trace.WriteLine("frmMain.CacheAssetTableMap Start")
            Dim strSQL As String = "SELECT DISTINCT TableName FROM ctlAssetTableMap ORDER BY TableName"
            Dim Row As DataRow
            Dim assetTableMap As New DataTable
            Dim nRows As Int32
            Dim strTableName As String

            m_db.FillDataTable(strSQL, assetTableMap)

            nRows = 0
            For Each Row In assetTableMap.Rows
                ' Null table names are skipped.
                If Not Row.IsNull(0) Then
                    strTableName = CType(Row(0), String)
                    Dim dtSchema As New DataTable
                    m_db.TableSchema(strTableName, dtSchema)
                End If
                nRows += 1
            Next

        Catch ex As Exception
            ' Failures are only traced, not logged, and the completion trace below still runs.
            Trace.WriteLine("frmMain.CacheAssetTableMap Err " & ex.Message)
        End Try

        Trace.WriteLine("frmMain.CacheAssetTableMap Complete")

    End Sub

    ''' <summary>
    ''' Rebuilds the heading map from ctlColumnMap: table Asset, column AssetID and heading "Asset
    ''' ID" become key "asset.[assetid]" with heading "Asset ID". Keys are lower-cased but headings
    ''' keep their case.
    ''' </summary>
    Private Sub CreateTableColumnMap()
        Trace.WriteLine("frmMain.CreateTableColumnMap")
        Try
            ' The map is replaced before the query runs, so a failed query leaves it empty rather
            ' than stale.
            m_dtGridColumnMap = New DataTable
            m_dtGridColumnMap.Columns.Add("TableColumn", System.Type.GetType("System.String"))
            m_dtGridColumnMap.Columns.Add("Heading", System.Type.GetType("System.String"))
            Dim sSQL As String = "SELECT [Table], [Column], ColumnHeading FROM ctlColumnMap ORDER BY [Table], [Column]"
            Dim dt As New DataTable
            m_db.FillDataTable(sSQL, dt)
            Dim dr, drAdd As DataRow
            Dim sColumn, sHeading, Table As String
            For Each dr In dt.Rows
                ' Rows with any null among table, column or heading are skipped.
                If Not (dr.IsNull(0) OrElse dr.IsNull(1) OrElse dr.IsNull(2)) Then
                    Table = CType(dr.Item(0), String).ToLower
                    sColumn = CType(dr.Item(1), String).ToLower
                    sHeading = CType(dr.Item(2), String)
                    drAdd = m_dtGridColumnMap.NewRow
                    drAdd.Item(0) = Table & ".[" & sColumn & "]"
                    drAdd.Item(1) = sHeading
                    Trace.WriteLine("frmMain.CreateTableColumnMap " & CStr(drAdd.Item(0)) & " -> '" & sHeading & "'")
                    m_dtGridColumnMap.Rows.Add(drAdd)
                End If
            Next

        Catch ex As Exception
            LogError("frmMain.CreateTableColumnMap", ex, False)
        End Try
    End Sub

End Class
