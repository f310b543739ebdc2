Imports System.Threading
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinToolbars

' The asset tree, its reports and the queries, tried as a user would in the main window, on a database
' holding two assets imported by the program from agent .inv files.
Public Class ReportTests
    Implements IDisposable

    Private ReadOnly m_Main As AuditConsole.frmMain
    Private ReadOnly m_Answers As New ReportDialogs

    Public Sub New()
        TestDatabase.NewJetDatabase()
        ' The demo licence and its asset limit, set as the console does before it loads anything.
        AuditConsole.Utils.SetLicenceDetails()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "reports" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Import(WriteInv(folder, "WORKGROUP\PC01", "1024", "11111-OEM"))
        Import(WriteInv(folder, "WORKGROUP\PC02", "2048", "22222-OEM"))
        Assert.Equal("2", Query("SELECT COUNT(*) FROM Win32_OperatingSystem WHERE Caption = 'Windows Test Edition'"))
        AuditConsole.UserSettings.FirstTimeAppRun = False
        AuditConsole.UserSettings.SelfAuditNetworkScan = False
        m_Main = New AuditConsole.frmMain
        Try
            m_Main.Show()
            WaitFor(Function() FindNode(Function(n) Tag(n) = "MComputerRecords" AndAlso n.Text.Contains("( 2 )")) IsNot Nothing)
            ' The grid view: reports then show their rows in the window, not only in the HTML file.
            If HtmlView Then Click("ID_HtmlView")
            m_Answers.Messages.Clear()
        Catch
            Dispose()
            Throw
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Main.Close()
        MainWindowTests.Pump(200)
        m_Answers.Dispose()
    End Sub

    <Fact>
    Public Sub TreeRefreshShowsAnAssetLoadedSinceTheStart()
        Dim folder As String = Path.Combine(AuditConsole.UserSettings.UserBase, "more")
        Directory.CreateDirectory(folder)
        Import(WriteInv(folder, "OFFICE\PC03", "512", "33333-OEM"))
        Assert.Null(FindNode(Function(n) n.Text = "OFFICE"))

        Click("ID_TreeRefresh")

        WaitFor(Function() FindNode(Function(n) n.Text = "OFFICE") IsNot Nothing)
        Assert.Contains("( 3 )", FindNode(Function(n) Tag(n) = "MComputerRecords").Text)
    End Sub

    <Fact>
    Public Sub AssetSummaryIsWrittenAsHtmlAndItsRowsShown()
        Dim aid As String = Query("SELECT AID FROM Asset WHERE AssetID = 'WORKGROUP\PC02'")
        Dim html As String = AuditConsole.UserSettings.UserBase & AuditConsole.UserSettings.AssetSummaryCache & "\" & aid & ".html"

        SelectNode("B" & aid, 5000)

        Assert.Contains("PC02", File.ReadAllText(html.Replace("\", "/")))
        Assert.True(m_Main.UltraGrid1.Visible)
        Assert.Contains("WORKGROUP\PC02", GridText())
    End Sub

    <Fact>
    Public Sub AdminFieldEditIsStoredAndUserDefinedRowIsMadeOnFirstEdit()
        Dim aid As String = Query("SELECT AID FROM Asset WHERE AssetID = 'WORKGROUP\PC01'")
        SelectNode("A" & aid & ",Admin")
        EditCard("Department", "Sales")
        Assert.Equal("Sales", Query("SELECT DeptID FROM Admin WHERE AID = " & aid))

        SelectNode("A" & aid & ",UserDefined")
        EditCard(m_Main.UltraGrid1.Rows(0).Cells(0).Text, "Asset tag 7")
        Dim stored As New DataTable
        Dim db As New AuditConsole.DBAccess
        db.ConnectionString = AuditConsole.UserSettings.DataBaseConnection
        db.FillDataTable("SELECT * FROM UserDefined WHERE AID = " & aid, stored)
        db.Shutdown()
        Assert.Contains("Asset tag 7", stored.Rows(0).ItemArray)
    End Sub

    <Fact>
    Public Sub ComputerRecordListsShowEachImportedAsset()
        SelectNode("MComputerRecords")
        Assert.Contains("2", GridText())

        SelectNode("MWin32ComputerRecords")
        Assert.Equal(2, m_Main.UltraGrid1.Rows.Count)
        Assert.Contains("WORKGROUP\PC01", GridText())
        Assert.Contains("22222-OEM", GridText())

        SelectNode("MWorkGroupDomain")
        Assert.Equal(2, m_Main.UltraGrid1.Rows.Count)
        Assert.Contains("WORKGROUP\PC02", GridText())
    End Sub

    <Fact>
    Public Sub OperatingSystemReportsCountAndListTheAssetsOfEachSystemAndSerialNumber()
        SelectNode("MOperatingSystems")
        Assert.Contains("Windows Test Edition", GridText())

        SelectNode("OWindows Test Edition")
        Assert.Equal(2, m_Main.UltraGrid1.Rows.Count)

        SelectNode("N11111-OEM")
        Assert.Contains("WORKGROUP\PC01", GridText())
        Assert.DoesNotContain("WORKGROUP\PC02", GridText())
    End Sub

    <Fact>
    Public Sub SearchStepsThroughTheMatchingNodesAndTellsWhenNoneMatch()
        Search("pc0")
        Assert.Equal("PC01", m_Main.UltraTree1.ActiveNode.Text)
        Search("pc0")
        Assert.Equal("PC02", m_Main.UltraTree1.ActiveNode.Text)

        Search("no such machine")
        Assert.Single(m_Answers.Messages)
    End Sub

    <Fact>
    Public Sub HtmlViewShowsTheBrowserAndGridViewTheGridAndPanesClose()
        SelectNode("MWin32ComputerRecords")
        Click("ID_HtmlView")
        Assert.True(HtmlView)
        Assert.False(m_Main.UltraGrid1.Visible)
        Click("ID_HtmlView")
        Assert.True(m_Main.UltraGrid1.Visible)
        Assert.Equal(2, m_Main.UltraGrid1.Rows.Count)

        Click("ID_Pane_1")
        Assert.False(m_Main.UltraTree1.Visible)
        Click("ID_Pane_1")
        Assert.True(m_Main.UltraTree1.Visible)
    End Sub

    ' A where clause whose value is left empty is refused: the dialog stays open and says what is missing.
    <Fact>
    Public Sub EasyBuilderWhereRefusesAClauseWithAnEmptyValue()
        Dim where As New WhereDialog
        Dim status As String = Nothing, stillOpen As Boolean
        where.TreeNodes = m_Main.UltraTree1.Nodes
        m_Answers.Handle(Of WhereDialog)(
            Sub(shown)
                Dim clause = shown.dtWhere.Rows.Add("Admin.DeptID", "=", "", CInt(AuditConsole.DBAccess.Data_Types.typeString).ToString)
                shown.PressOK()
                status = Controls(shown).OfType(Of Infragistics.Win.UltraWinStatusBar.UltraStatusBar)().First().Text
                stillOpen = shown.Visible
                clause.Item(2) = "Sales"
                shown.PressOK()
            End Sub)

        Dim result As DialogResult
        Guarded(Sub() result = where.ShowDialog())
        Assert.Equal(DialogResult.OK, result)
        Assert.Empty(m_Answers.Messages)
        Assert.Equal("Value not set", status)
        Assert.True(stillOpen)
    End Sub

    ' The easy builder from its menu, as a user: a field picked in its tree, a where clause made in its own
    ' dialog (its field from the picker, its value typed), refused while the value is empty, then the query run.
    <Fact>
    Public Sub EasyBuilderRunsTheChosenFieldsWithAWhereClauseTypedInItsOwnDialog()
        Query("UPDATE Admin SET DeptID = 'Field''s sales' WHERE AssetID = 'WORKGROUP\PC02'")
        Dim status As String = Nothing, okWhileEmpty As Boolean = True, stillOpen As Boolean
        m_Answers.Handle(Of AuditConsole.frmSelectTableField)(
            Sub(picker)
                PickNode(picker.UltraTree1, "Admin.[DeptID].")
                picker.btnOK.PerformClick()
            End Sub)
        m_Answers.Handle(Of AuditConsole.frmEasyBuilderWhere)(
            Sub(where)
                ' Add opens the field picker for the new clause; the operator is chosen, the value typed and rubbed out.
                where.btnAdd.PerformClick()
                Dim clause = where.UltraGrid1.Rows(0)
                clause.Cells(1).Value = "="
                TypeInto(where.UltraGrid1, clause.Cells(2), "x")
                Controls(where.UltraGrid1).OfType(Of TextBox)().First(Function(t) t.Visible).Text = ""
                status = Controls(where).OfType(Of Infragistics.Win.UltraWinStatusBar.UltraStatusBar)().First().Text
                okWhileEmpty = where.btnOK.Enabled
                where.btnOK.PerformClick()
                stillOpen = where.Visible
                TypeInto(where.UltraGrid1, clause.Cells(2), "Field's sales")
                where.btnOK.PerformClick()
            End Sub)
        m_Answers.Handle(Of AuditConsole.frmEasyBuilder)(
            Sub(builder)
                ' The builder shows while its load still waits for the schema loader; its status text is set once
                ' the loader is done, and till then it is handed over again later.
                If builder.StatusBar1.Text = "" Then
                    m_Answers.Again(builder)
                    Return
                End If
                PickNode(builder.UltraTree1, "Admin.[AssetID].")
                builder.btnAdd.PerformClick()
                builder.btnWhereClause.PerformClick()
                builder.btnRunQuery.PerformClick()
            End Sub)

        Guarded(Sub() Click("ID_EasyBuilder"))

        Assert.Empty(m_Answers.Messages)
        Assert.Equal("Value not set", status)
        Assert.False(okWhileEmpty)
        Assert.True(stillOpen)
        Assert.Contains("WORKGROUP\PC02|", GridText())
        Assert.DoesNotContain("WORKGROUP\PC01", GridText())
    End Sub

    <Fact>
    Public Sub SqlBuilderRunsTheEditedQueryAndReQueryRunsItAgain()
        m_Answers.Handle(Of AuditConsole.frmSQLBuilder)(
            Sub(builder)
                builder.txtSQL.Text = "SELECT AssetID FROM Asset WHERE AssetID LIKE '%PC01'"
                builder.btnOK.PerformClick()
            End Sub)
        Click("ID_SQLBuilder")
        Assert.Equal(1, m_Main.UltraGrid1.Rows.Count)
        Assert.Contains("WORKGROUP\PC01", GridText())

        Query("UPDATE Asset SET AssetID = 'WORKGROUP\NEWPC01' WHERE AssetID = 'WORKGROUP\PC01'")
        Click("ID_ReQuery")
        Assert.Contains("WORKGROUP\NEWPC01", GridText())

        ' A query of a table the database does not hold fails, and says so.
        m_Answers.Handle(Of AuditConsole.frmSQLBuilder)(
            Sub(builder)
                builder.txtSQL.Text = "SELECT AssetID FROM Assets"
                builder.btnOK.PerformClick()
            End Sub)
        Click("ID_SQLBuilder")
        Assert.Contains(m_Answers.Messages, Function(m) m.Contains("The query failed to run"))
    End Sub

    <Fact>
    Public Sub ChangedFieldLabelHeadsTheColumnOfTheReRunQuery()
        m_Answers.Handle(Of AuditConsole.frmSQLBuilder)(
            Sub(builder)
                builder.txtSQL.Text = "SELECT Admin.[PrimaryLogin] FROM Admin"
                builder.btnOK.PerformClick()
            End Sub)
        Click("ID_SQLBuilder")
        Assert.Contains("Primary login", Captions())

        m_Answers.Handle(Of AuditConsole.frmTableFieldMapper)(
            Sub(mapper)
                ' The dialog reads the current labels once its schema tree is loaded, in its Load, where
                ' Mono already shows it: until then it is handed over again, not waited for here.
                Dim row = mapper.UltraGrid1.Rows.FirstOrDefault(Function(r) r.Cells(0).Text.Contains("PrimaryLogin"))
                If row Is Nothing Then
                    m_Answers.Again(mapper)
                    Return
                End If
                row.Cells(1).Value = "Logged-in user"
                row.Update()
                mapper.btnOK.PerformClick()
            End Sub)
        Guarded(Sub() Click("ID_ChangeFieldLabels"))

        Assert.Empty(m_Answers.Messages)

        Assert.Contains("Logged-in user", Captions())
    End Sub

    <Fact>
    Public Sub QuerySavedInMineAppearsInItsMenuAndRuns()
        SelectNode("MWin32ComputerRecords")
        Dim saved As String = Path.Combine(AuditConsole.UserSettings.UserBase, "Queries/Mine/Two machines.sql")
        m_Answers.Handle(Of Form)(Sub(dialog) SaveAs(dialog, saved), "DialogForm")
        Click("ID_SQLSave")
        MainWindowTests.Pump(2000)
        Assert.Contains("##SQL#", File.ReadAllText(saved))

        SelectNode("MComputerRecords")
        Dim mine As ToolStripDropDownItem = OpenMenu("ID_SQLMine")
        Dim entry As ToolStripItem = AllItems(mine.DropDownItems).Single(Function(i) i.Text = "Two machines")
        entry.PerformClick()
        MainWindowTests.Pump(1000)

        Assert.Equal(2, m_Main.UltraGrid1.Rows.Count)
        Assert.Contains("WORKGROUP\PC02", GridText())

        ' A column that the query sorts keeps its values.
        File.WriteAllText(Path.Combine(AuditConsole.UserSettings.UserBase, "Queries/Mine/Sorted machines.sql"),
                          "##TITLE#" & vbCrLf & "Sorted machines" & vbCrLf & "##SQL#" & vbCrLf & "SELECT Asset.AssetID AS Machine FROM Asset" & vbCrLf &
                          "##OPERATION#" & vbCrLf & "Machine" & vbCrLf & "Sort" & vbCrLf)
        mine = OpenMenu("ID_SQLMine")
        AllItems(mine.DropDownItems).Single(Function(i) i.Text = "Sorted machines").PerformClick()
        MainWindowTests.Pump(1000)
        Assert.Contains("WORKGROUP\PC01", GridText())
    End Sub

    <Fact>
    Public Sub StandardQueryRunsFromItsMenu()
        Dim standard As ToolStripDropDownItem = OpenMenu("ID_SQLStandard")
        Dim entry As ToolStripItem = AllItems(standard.DropDownItems).First(Function(i) i.Text = "Operating systems")
        entry.PerformClick()
        MainWindowTests.Pump(1000)

        Assert.Contains("Windows Test Edition", GridText())
    End Sub

    <Fact>
    Public Sub GridReportIsSavedAsTabSeparatedTextAndAnHtmlReportLoadsBack()
        SelectNode("MWin32ComputerRecords")
        ' The user's report folder, as the console makes it at its start.
        Directory.CreateDirectory(Path.Combine(AuditConsole.UserSettings.UserBase, "Reports"))
        Dim text As String = Path.Combine(AuditConsole.UserSettings.UserBase, "Reports/machines.txt")
        m_Answers.Handle(Of Form)(Sub(dialog) SaveAs(dialog, text), "DialogForm")
        Click("ID_SaveReport")
        Dim lines As String() = File.ReadAllLines(text)
        Assert.Contains(lines, Function(l) l.Contains("WORKGROUP\PC01" & vbTab))
        Assert.Contains(lines, Function(l) l.Contains("WORKGROUP\PC02" & vbTab))

        Dim html As String = Path.Combine(AuditConsole.UserSettings.UserBase, "Reports/saved.html")
        File.WriteAllText(html, "<html><body>saved report</body></html>")
        m_Answers.Handle(Of Form)(Sub(dialog) SaveAs(dialog, html), "DialogForm")
        Click("ID_LoadReport")
        Assert.False(m_Main.UltraGrid1.Visible)
        Assert.True(m_Main.AxWebBrowser1.Visible)
    End Sub

    <Fact>
    Public Sub PrintPreviewShowsTheGridRowsOnItsPages()
        ReportPrinter.Ensure()
        SelectNode("MWin32ComputerRecords")
        Dim printed As New List(Of String)
        AddHandler m_Main.UltraGrid1.InitializePrintPreview,
            Sub(sender, e)
                AddHandler e.PrintDocument.PrintPage, Sub(s, p) printed.Add(GridText())
            End Sub
        Dim previews As Integer = 0
        m_Answers.Handle(Of PrintPreviewDialog)(Sub(preview)
                                                     MainWindowTests.Pump(1500)
                                                     previews += 1
                                                     preview.Close()
                                                 End Sub)

        Click("ID_PrintPreview")

        Assert.Equal(1, previews)
        Assert.NotEmpty(printed)
        Assert.Empty(m_Answers.Messages)
    End Sub

    <Fact>
    Public Sub CopyPutsTheSelectedRowsOnTheClipboardAndSelectAllSelectsEveryRow()
        SelectNode("MWin32ComputerRecords")
        Click("ID_SelectAll")
        Assert.Equal(2, m_Main.UltraGrid1.Selected.Rows.Count)
        Click("ID_InvertSelection")
        Assert.Equal(0, m_Main.UltraGrid1.Selected.Rows.Count)

        m_Main.UltraGrid1.Rows(1).Selected = True
        Click("ID_Copy")
        Dim copied As String = Clipboard.GetText()
        Assert.StartsWith(CStr(m_Main.UltraGrid1.Rows(1).Cells(0).Value) & vbTab, copied)
        Assert.Contains(CStr(m_Main.UltraGrid1.Rows(1).Cells("AssetID").Value), copied)
        Assert.DoesNotContain(CStr(m_Main.UltraGrid1.Rows(0).Cells("AssetID").Value), copied)
    End Sub

    ' ---- helpers ----

    Private ReadOnly Property HtmlView As Boolean
        Get
            Return CType(m_Main.UltraToolbarsManager1.Tools("ID_HtmlView"), StateButtonTool).Checked
        End Get
    End Property

    ''' <summary>Runs the window's messages until the condition holds (30 s at most).</summary>
    Private Shared Sub WaitFor(ByVal done As Func(Of Boolean))
        Dim until As Date = Date.Now.AddSeconds(30)
        While Not done()
            Assert.True(Date.Now < until, "timed out")
            MainWindowTests.Pump(100)
        End While
    End Sub

    ''' <summary>Clicks the menu or toolbar entry of this tool key, as a user would, and lets the window work.</summary>
    Private Sub Click(ByVal key As String)
        Item(key).PerformClick()
        MainWindowTests.Pump(1000)
    End Sub

    ''' <summary>Opens the menu of this key and the menus it lies in, as a user opening Reports, then its sub menu, does.</summary>
    Private Function OpenMenu(ByVal key As String) As ToolStripDropDownItem
        Dim menu As ToolStripDropDownItem = DirectCast(Item(key), ToolStripDropDownItem)
        ' Each opening builds its menu's entries anew, so the entry is looked up again.
        If TypeOf menu.OwnerItem Is ToolStripDropDownItem Then
            OpenMenu(menu.OwnerItem.Name)
            menu = DirectCast(Item(key), ToolStripDropDownItem)
        End If
        menu.ShowDropDown()
        MainWindowTests.Pump(300)
        Return menu
    End Function

    Private Function Item(ByVal key As String) As ToolStripItem
        For Each strip As ToolStrip In Controls(m_Main).OfType(Of ToolStrip)().OrderByDescending(Function(m) TypeOf m Is MenuStrip)
            Dim found As ToolStripItem = AllItems(strip.Items).FirstOrDefault(Function(i) i.Name = key)
            If found IsNot Nothing Then Return found
        Next
        Throw New Exception("no tool " & key)
    End Function

    Private Shared Function AllItems(ByVal items As ToolStripItemCollection) As List(Of ToolStripItem)
        Dim all As New List(Of ToolStripItem)
        For Each i As ToolStripItem In items
            all.Add(i)
            If TypeOf i Is ToolStripDropDownItem Then all.AddRange(AllItems(DirectCast(i, ToolStripDropDownItem).DropDownItems))
        Next
        Return all
    End Function

    Private Shared Function Controls(ByVal parent As Control) As List(Of Control)
        Dim all As New List(Of Control) From {parent}
        For Each child As Control In parent.Controls
            all.AddRange(Controls(child))
        Next
        Return all
    End Function

    Private Shared Function Tag(ByVal n As UltraTreeNode) As String
        Return If(TypeOf n.Tag Is String, CStr(n.Tag), "")
    End Function

    Private Function FindNode(ByVal match As Func(Of UltraTreeNode, Boolean)) As UltraTreeNode
        Return FindIn(m_Main.UltraTree1.Nodes, match)
    End Function

    Private Shared Function FindIn(ByVal nodes As TreeNodesCollection, ByVal match As Func(Of UltraTreeNode, Boolean)) As UltraTreeNode
        For Each n As UltraTreeNode In nodes
            If match(n) Then Return n
            Dim found As UltraTreeNode = FindIn(n.Nodes, match)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>Selects the tree node with this tag, as a click on it does.</summary>
    Private Sub SelectNode(ByVal nodeTag As String, Optional ByVal wait As Integer = 1500)
        Dim node As UltraTreeNode = FindNode(Function(n) Tag(n) = nodeTag)
        Assert.True(node IsNot Nothing, "no node " & nodeTag)
        m_Main.UltraTree1.SelectedNodes.Clear()
        node.Selected = True
        MainWindowTests.Pump(wait)
    End Sub

    Private Function Captions() As List(Of String)
        Dim columns = m_Main.UltraGrid1.DisplayLayout.Bands(0).Columns
        Return Enumerable.Range(0, columns.Count).Select(Function(i) columns(i).Header.Caption).ToList()
    End Function

    Private Function GridText() As String
        Dim text As New Text.StringBuilder
        For Each row As Infragistics.Win.UltraWinGrid.UltraGridRow In m_Main.UltraGrid1.Rows
            For Each cell As Infragistics.Win.UltraWinGrid.UltraGridCell In row.Cells
                text.Append(cell.Text).Append("|")
            Next
            text.AppendLine()
        Next
        Return text.ToString()
    End Function

    ''' <summary>Types a value into the card row of this field and leaves the row, which commits it.</summary>
    Private Sub EditCard(ByVal field As String, ByVal value As String)
        Dim row = m_Main.UltraGrid1.Rows.Single(Function(r) r.Cells(0).Text = field)
        row.Cells(1).Value = value
        row.Update()
        MainWindowTests.Pump(500)
    End Sub

    ''' <summary>Runs the action; a dialog that waits for input it never gets is closed after a minute, so the test fails instead of hanging.</summary>
    Private Sub Guarded(ByVal action As Action)
        Using guard As New Threading.Timer(Sub() m_Answers.CloseAll(), Nothing, 60000, Timeout.Infinite)
            action()
        End Using
    End Sub

    ''' <summary>Clicks the node of the dialog's field tree whose tag starts so, which makes it the active, selected node.</summary>
    Private Shared Sub PickNode(ByVal tree As UltraTree, ByVal tagStart As String)
        ' The builder's tree is filled by its schema loader, which may still be at work when the builder shows.
        Dim node As UltraTreeNode = Nothing
        WaitFor(Function()
                    node = FindIn(tree.Nodes, Function(n) Tag(n).StartsWith(tagStart))
                    Return node IsNot Nothing
                End Function)
        tree.ActiveNode = node
        node.Selected = True
    End Sub

    ''' <summary>Types into a grid cell as a user does: the cell entered, then one key at a time into its editor.</summary>
    Private Shared Sub TypeInto(ByVal grid As Infragistics.Win.UltraWinGrid.UltraGrid, ByVal cell As Infragistics.Win.UltraWinGrid.UltraGridCell, ByVal text As String)
        grid.ActiveCell = cell
        grid.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)
        For Each key As Char In text
            ' An edit that ended after a key loses the keys after it, as the user's typing would be lost.
            Dim editor As TextBox = Controls(grid).OfType(Of TextBox)().FirstOrDefault(Function(t) t.Visible)
            If editor Is Nothing Then Return
            editor.SelectedText = key
            MainWindowTests.Pump(50)
        Next
    End Sub

    Private Sub Search(ByVal text As String)
        CType(m_Main.UltraToolbarsManager1.Tools("ID_SearchCriteria"), TextBoxTool).Text = text
        Click("ID_Search")
    End Sub

    ''' <summary>ReportDialogs Mono's file dialog: the file name typed into its name box, then its accept button.</summary>
    Private Shared Sub SaveAs(ByVal dialog As Form, ByVal fileName As String)
        Dim box As ComboBox = Controls(dialog).OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
        box.Text = fileName
        Controls(dialog).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Save" OrElse b.Text.Replace("&", "") = "Open").PerformClick()
    End Sub

    Private Shared Function Query(ByVal sql As String) As String
        Dim db As New AuditConsole.DBAccess
        db.ConnectionString = AuditConsole.UserSettings.DataBaseConnection
        Try
            If sql.StartsWith("UPDATE") Then Return db.ExecuteNonQuery(sql)
            Return db.ExecuteScalar(sql)
        Finally
            db.Shutdown()
        End Try
    End Function

    ''' <summary>An agent's audit of one Windows machine, made into an .inv file by the codec the console uses.</summary>
    Private Shared Function WriteInv(ByVal folder As String, ByVal assetID As String, ByVal memory As String, ByVal serial As String) As String
        Dim name As String = Path.Combine(folder, assetID.Replace("\", "_"))
        File.WriteAllText(name & ".xml", "<?xml version=""1.0"" ?><galnoFen><Source>RemoteAudit</Source><AuditMachine><HardwareAudit>" &
            "<Admin><AssetID>" & assetID & "</AssetID><AssetType>Win32</AssetType><AuditDateTime>3 Feb 2025 10:20:30</AuditDateTime><NetworkAudit>1</NetworkAudit></Admin>" &
            "<Win32_ComputerSystem><PC_Name>" & assetID.Split("\"c)(1) & "</PC_Name><PC_Domain>" & assetID.Split("\"c)(0) & "</PC_Domain><PC_TotalPhysicalMemory>" & memory & "</PC_TotalPhysicalMemory></Win32_ComputerSystem>" &
            "<Win32_OperatingSystem><Caption>Windows Test Edition</Caption><SerialNumber>" & serial & "</SerialNumber><CSDVersion>Service Pack 1</CSDVersion></Win32_OperatingSystem>" &
            "</HardwareAudit><SoftwareAudit></SoftwareAudit></AuditMachine></galnoFen>")
        Assert.True(New LZW.Codec().Compress(name & ".xml", name & ".inv"))
        File.Delete(name & ".xml")
        Return name & ".inv"
    End Function

    Private Shared Sub Import(ByVal inv As String)
        Dim db As New AuditConsole.DBAccess
        db.ConnectionString = AuditConsole.UserSettings.DataBaseConnection
        Dim loader As New AuditConsole.LoadAsset(Nothing, inv, db, Nothing)
        db.BeginTransaction()
        loader.LoadINVFile()
        db.Commit()
        db.Shutdown()
    End Sub
End Class

''' <summary>
''' ReportDialogs the dialogs a test meets: messages (their text kept) and the demo's About are closed with OK;
''' a dialog a test has a handler for is handed to it on its own window thread.
''' </summary>
Friend Class ReportDialogs
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly m_Handlers As New List(Of Tuple(Of Type, String, Action(Of Form)))
    Private ReadOnly m_Seen As New HashSet(Of Form)
    Private m_Running As Boolean = True
    Private ReadOnly m_Thread As Thread

    Public Sub New()
        m_Thread = New Thread(AddressOf Watch)
        m_Thread.IsBackground = True
        m_Thread.Start()
    End Sub

    ''' <summary>Hands each new visible form of type T (whose type name holds nameContains) to the handler.</summary>
    Public Sub Handle(Of T As Form)(ByVal handler As Action(Of T), Optional ByVal nameContains As String = "")
        SyncLock m_Handlers
            m_Handlers.RemoveAll(Function(h) h.Item1 Is GetType(T) AndAlso h.Item2 = nameContains)
            m_Handlers.Add(Tuple.Create(GetType(T), nameContains, New Action(Of Form)(Sub(f) handler(DirectCast(f, T)))))
        End SyncLock
    End Sub

    Private Sub Watch()
        While m_Running
            Dim forms As Form()
            Try
                forms = Application.OpenForms.Cast(Of Form).ToArray()
            Catch ex As InvalidOperationException
                Continue While
            End Try
            SyncLock m_Seen
                m_Seen.RemoveWhere(Function(f) Not f.Visible)
            End SyncLock
            ' Only the newest open dialog takes input: one that opens another while it loads waits for it.
            Dim newest As Form = forms.LastOrDefault(Function(o) o.Visible AndAlso o.Modal)
            For Each f As Form In forms
                If Not f.Visible OrElse Not f.IsHandleCreated Then Continue For
                If f.Modal AndAlso f IsNot newest Then Continue For
                SyncLock m_Seen
                    If m_Seen.Contains(f) Then Continue For
                End SyncLock
                Dim answer As Action = Nothing
                If TypeOf f Is AuditConsole.frmShowMessage Then
                    answer = Sub()
                                 SyncLock Messages
                                     Messages.Add(String.Join(" ", LabelTexts(f)))
                                 End SyncLock
                                 f.DialogResult = DialogResult.OK
                             End Sub
                ElseIf TypeOf f Is AuditConsole.frmAbout Then
                    answer = Sub() f.DialogResult = DialogResult.OK
                Else
                    SyncLock m_Handlers
                        For Each h In m_Handlers
                            If h.Item1.IsInstanceOfType(f) AndAlso f.GetType().FullName.Contains(h.Item2) AndAlso f.Modal Then
                                Dim run As Action(Of Form) = h.Item3
                                answer = Sub()
                                             Try
                                                 run(f)
                                             Catch ex As Exception
                                                 ' A handler that fails closes its dialog, so the test ends and tells why.
                                                 SyncLock Messages
                                                     Messages.Add(f.GetType().Name & " handler: " & ex.Message)
                                                 End SyncLock
                                                 f.DialogResult = DialogResult.Cancel
                                             End Try
                                         End Sub
                                Exit For
                            End If
                        Next
                    End SyncLock
                End If
                If answer IsNot Nothing Then
                    SyncLock m_Seen
                        m_Seen.Add(f)
                    End SyncLock
                    f.BeginInvoke(answer)
                End If
            Next
            Thread.Sleep(100)
        End While
    End Sub

    ''' <summary>Hands this dialog to its handler again when it is next the newest.</summary>
    Public Sub Again(ByVal dialog As Form)
        SyncLock m_Seen
            m_Seen.Remove(dialog)
        End SyncLock
    End Sub

    ''' <summary>Closes every open dialog, newest first, and says so in Messages: a guard against a dialog that waits for ever.</summary>
    Public Sub CloseAll()
        Dim open As String() = Dialogs.CancelOpenDialogs()
        SyncLock Messages
            If open.Length > 0 Then Messages.Add("timed out: " & String.Join(", ", open))
        End SyncLock
    End Sub

    Private Shared Function LabelTexts(ByVal parent As Control) As List(Of String)
        Dim texts As New List(Of String)
        For Each c As Control In parent.Controls
            If TypeOf c Is Label Then texts.Add(c.Text)
            texts.AddRange(LabelTexts(c))
        Next
        Return texts
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Running = False
        m_Thread.Join()
    End Sub
End Class

''' <summary>The printer the print tests need: stubs/Printer/start.sh (CUPS with a PDF queue) when none is installed.</summary>
Friend Module ReportPrinter
    Public Sub Ensure()
        If Drawing.Printing.PrinterSettings.InstalledPrinters.Count > 0 Then Return
        Dim script As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/Printer/start.sh"))
        Using p As Process = Process.Start(New ProcessStartInfo("bash", """" & script & """") With {.UseShellExecute = False})
            p.WaitForExit()
        End Using
    End Sub
End Module

''' <summary>The easy builder's where dialog; its OK is pressed through the dialog's own handler, as the button does when enabled.</summary>
Friend Class WhereDialog
    Inherits AuditConsole.frmEasyBuilderWhere

    Public Sub PressOK()
        btnOK_Click(btnOK, EventArgs.Empty)
    End Sub
End Class
