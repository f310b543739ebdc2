' Each test starts from a new Jet database, because OpenDatabase calls
' TestDatabase.NewJetDatabase. Some tests drive a dialog directly, calling its private handlers
' through Invoke and reading private fields through Field. Others run inside WithMainWindow, which
' adds PC01 and PC02, shows frmMain, hands the window and database to the test body, and closes
' both afterwards. Respond runs an action while a background thread answers message, About and
' yes/no forms. PumpUntil keeps the message loop and Idle event running so the window's deferred
' work gets done. Results are checked through SQL counts via ExecuteScalar and through tree node
' texts.
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinTree

' Assets, groups and software licences, through the dialogs, tree nodes and main-window commands the console uses.
Public Class AssetTests
    <Fact>
    Public Sub AddComputerStoresTheRecordAndRefusesItsIdTwice()
        Dim db As AuditConsole.DBAccess = OpenDatabase()
        Dim dialog As New AuditConsole.frmAddComputer
        dialog.db = db
        dialog.AssetID = "PC02"
        dialog.chLinux.Checked = True
        ' CloseEach returns how many message forms were shown and closed while the OK handler ran.
        Dim shown As Integer = Dialogs.CloseEach(Of AuditConsole.frmShowMessage)(Sub() Invoke(dialog, "btnOK_Click", Nothing, EventArgs.Empty))
        ' The same ID is set again so the second click submits PC02 a second time.
        dialog.AssetID = "PC02"
        shown += Dialogs.CloseEach(Of AuditConsole.frmShowMessage)(Sub() Invoke(dialog, "btnOK_Click", Nothing, EventArgs.Empty))

        ' Two messages, one per click, together with a single Asset row and a single Admin row,
        ' show that the second click stored nothing.
        Assert.Equal(2, shown)
        ' Checking chLinux makes the asset type Linux, and the record is stored with NetworkAudit
        ' = 0.
        Assert.Equal("1", db.ExecuteScalar("SELECT COUNT(*) FROM Asset WHERE AssetID = 'PC02' AND AssetType = 'Linux' AND NetworkAudit = 0").ToString())
        Assert.Equal("1", db.ExecuteScalar("SELECT COUNT(*) FROM Admin WHERE AssetID = 'PC02'").ToString())
        db.Shutdown()
    End Sub

    <Fact>
    Public Sub GeneralEquipmentFromTheGridIsStoredAndUsesNoLicenceSeat()
        WithMainWindow(Sub(main, db)
                           Cmds(main, "ID_AddGeneralEquipment")
                           ' Table 0 of m_CurrentDS holds the grid's data, so a row added there
                           ' stands for a row the user inserted. The grid's AfterRowInsert handler
                           ' is then called directly, with Nothing as its event arguments.
                           Dim table As DataTable = CType(Field(main, "m_CurrentDS"), DataSet).Tables(0)
                           Dim row As DataRow = table.NewRow()
                           row("AssetID") = "Printer1"
                           row("GEField01") = "HP"
                           table.Rows.Add(row)
                           Respond(Sub() Invoke(main, "UltraGrid1_AfterRowInsert", main.UltraGrid1, Nothing))

                           ' The equipment data goes into GeneralEqpt, linked by AID to an Asset
                           ' row of type GenEqpt.
                           Assert.Equal("HP", db.ExecuteScalar("SELECT GEField01 FROM GeneralEqpt INNER JOIN Asset ON Asset.AID = GeneralEqpt.AID WHERE Asset.AssetID = 'Printer1' AND Asset.AssetType = 'GenEqpt'").ToString())
                           Assert.Equal(1, CType(Field(main, "nNodeGen"), UltraTreeNode).Nodes.Count)
                           ' Two is just the two computers WithMainWindow added, so the equipment
                           ' row is not counted in the total.
                           Assert.Equal(2, AuditConsole.Utils.UpdateAssetTotal(db))
                       End Sub)
    End Sub

    <Fact>
    Public Sub AddRowMakesItsRecordAtTheFirstEditAndSavesItWhenTheEditEnds()
        WithMainWindow(Sub(main, db)
                           Cmds(main, "ID_AddGeneralEquipment")
                           ' The test works on the visible DataGridView inside UltraGrid1 and on
                           ' the DataView bound to it.
                           Dim grid As DataGridView = FindGrid(main.UltraGrid1)
                           Dim view As DataView = CType(grid.DataSource, DataView)
                           ' Moving onto the new-row line alone creates nothing: after a 300 ms
                           ' pump the view still holds no rows.
                           grid.CurrentCell = grid.Rows(grid.NewRowIndex).Cells("AssetID")
                           PumpUntil(Function() False, 300)
                           Assert.Equal(0, view.Count)

                           ' Beginning an edit is what creates the record, taking the view from 0
                           ' rows to 1.
                           grid.BeginEdit(True)
                           Assert.True(grid.IsCurrentCellInEditMode)
                           Assert.Equal(1, view.Count)
                           grid.EditingControl.Text = "Printer1"
                           grid.EndEdit()
                           ' The save can complete later, through the message loop, so the test
                           ' polls for up to 10 s until the GenEqpt row exists.
                           PumpUntil(Function() db.ExecuteScalar("SELECT COUNT(*) FROM Asset WHERE AssetType = 'GenEqpt'").ToString() = "1", 10000)

                           Assert.Equal("Printer1", db.ExecuteScalar("SELECT AssetID FROM Asset WHERE AssetType = 'GenEqpt'").ToString())
                           ' Still one row, so saving did not add a second record to the view.
                           Assert.Equal(1, view.Count)
                           Assert.Equal(1, CType(Field(main, "nNodeGen"), UltraTreeNode).Nodes.Count)
                       End Sub)
    End Sub

    <Fact>
    Public Sub GroupRulesFillTheGroupWithTheAssetsTheyMatch()
        WithMainWindow(Sub(main, db)
                           Cmds(main, "ID_CreateNewGroup")
                           Dim grp As Integer = GroupId(db, "New group")
                           Dim rules As New AuditConsole.frmAddAssetsToGroup
                           rules.db = db
                           rules.GroupID = grp
                           ' Add starts each clause with empty text in every column; the picker then sets the type as text.
                           Assert.Equal(GetType(String), rules.dtWhere.Columns("Type").DataType)
                           ' The clause's columns are the field, the operator, the value, and the
                           ' type written as the number of typeString in text. It must match PC01
                           ' but not PC02, as the counts below show.
                           rules.dtWhere.Rows.Add("Asset.AssetID", "LIKE", "01", CInt(AuditConsole.DBAccess.Data_Types.typeString).ToString())
                           Invoke(rules, "btnOK_Click", Nothing, EventArgs.Empty)
                           Assert.Equal(DialogResult.OK, rules.DialogResult)

                           ' Group nodes are keyed Grp followed by the GroupID. Load fills in
                           ' their children, the first of which is the computer records node.
                           Dim node As AuditConsole.NodeUserGroup = main.UltraTree1.Nodes("UMyGroups").Nodes(String.Format("Grp{0}", grp))
                           node.Load()
                           Dim records As AuditConsole.NodeComputerRecords = node.Nodes(0)
                           Assert.Equal("Computer records ( 1 )", records.Text)
                           Dim windows As AuditConsole.NodeComputerType = records.Nodes(String.Format("Grp{0}MWin32ComputerRecords", grp))
                           ' Refresh is needed before AssetCount is read, whereas the records
                           ' node's text already reflects the count after Load.
                           windows.Refresh()
                           Assert.Equal(1, windows.AssetCount)
                           Assert.Equal("PC01", windows.Nodes(0).Text)
                           ' The rules dialog was never shown, so it is disposed here by hand.
                           rules.Dispose()
                       End Sub)
    End Sub

    <Fact>
    Public Sub DeleteAssetRemovesItsRowsAndGroupLinks()
        WithMainWindow(Sub(main, db)
                           Dim aid As Integer = CInt(db.ExecuteScalar("SELECT AID FROM Asset WHERE AssetID = 'PC01'"))
                           Cmds(main, "ID_CreateNewGroup")
                           Dim group As New AuditConsole.NodeComputerRecords(db, GroupId(db, "New group"))
                           group.Load()
                           ' A group member is added as its AID prefixed with B, which is the key
                           ' form AddAsset takes.
                           group.AddAsset("B" & aid)

                           ' Yes answers the delete confirmation, whereas the default No would
                           ' keep the asset.
                           Respond(Sub() Invoke(main, "DeleteAsset", aid), DialogResult.Yes)

                           Assert.Equal("0", db.ExecuteScalar("SELECT COUNT(*) FROM Asset WHERE AID = " & aid).ToString())
                           Assert.Equal("0", db.ExecuteScalar("SELECT COUNT(*) FROM Admin WHERE AID = " & aid).ToString())
                           Assert.Equal("0", db.ExecuteScalar("SELECT COUNT(*) FROM UserGroupAssets WHERE AID = " & aid).ToString())
                           ' Only PC02 remains after the delete, so the delete touched no other
                           ' asset.
                           Assert.Equal("1", db.ExecuteScalar("SELECT COUNT(*) FROM Asset").ToString())
                       End Sub)
    End Sub

    <Fact>
    Public Sub DeleteAllAssetsEmptiesTheAssetTable()
        WithMainWindow(Sub(main, db)
                           ' Cmds cannot be used here because it always answers No. The delete may
                           ' also finish after the command returns, hence the poll below.
                           Respond(Sub() Invoke(main, "Cmds", "ID_DeleteAllAssets"), DialogResult.Yes)
                           PumpUntil(Function() db.ExecuteScalar("SELECT COUNT(*) FROM Asset").ToString() = "0", 10000)

                           Assert.Equal("0", db.ExecuteScalar("SELECT COUNT(*) FROM Asset").ToString())
                           Assert.Equal("0", db.ExecuteScalar("SELECT COUNT(*) FROM Admin").ToString())
                       End Sub)
    End Sub

    <Fact>
    Public Sub GroupIsCreatedRenamedAndDeleted()
        WithMainWindow(Sub(main, db)
                           Cmds(main, "ID_CreateNewGroup")
                           ' The second new group is titled New group (1), so the two titles
                           ' remain distinct.
                           Cmds(main, "ID_CreateNewGroup")
                           Dim second As Integer = GroupId(db, "New group (1)")
                           Dim myGroups As UltraTreeNode = main.UltraTree1.Nodes("UMyGroups")
                           Dim node As AuditConsole.NodeUserGroup = myGroups.Nodes(String.Format("Grp{0}", second))

                           ' The label-edit handler acts on the active node, so the node is made
                           ' active before its text changes and the handler is called.
                           main.UltraTree1.ActiveNode = node
                           node.Text = "Servers"
                           Invoke(main, "UltraTree1_AfterLabelEdit", main.UltraTree1, Nothing)
                           Assert.Equal("Servers", db.ExecuteScalar("SELECT Title FROM UserGroups WHERE GroupID = " & second).ToString())
                           ' Its own name in other letters is no duplicate.
                           node.Text = "SERVERS"
                           Invoke(main, "UltraTree1_AfterLabelEdit", main.UltraTree1, Nothing)
                           Assert.Equal("SERVERS", db.ExecuteScalar("SELECT Title FROM UserGroups WHERE GroupID = " & second).ToString())

                           ' Deleting the group removes the active node, which is the renamed
                           ' second group, leaving only New group.
                           Cmds(main, "ID_DeleteGroup")
                           Assert.Equal("0", db.ExecuteScalar("SELECT COUNT(*) FROM UserGroups WHERE GroupID = " & second).ToString())
                           Assert.Equal(1, myGroups.Nodes.Count)
                           Assert.Equal("New group", myGroups.Nodes(0).Text)

                           ' Titles stay unique past "New group (10)", which sorts before "New group (2)".
                           For i As Integer = 1 To 11
                               Cmds(main, "ID_CreateNewGroup")
                           Next
                           ' The one remaining group plus 11 new ones gives 12 groups, and all 12
                           ' titles must be distinct.
                           Assert.Equal("12", db.ExecuteScalar("SELECT COUNT(*) FROM (SELECT DISTINCT Title FROM UserGroups)").ToString())
                       End Sub)
    End Sub

    <Fact>
    Public Sub AssetsJoinAGroupByDialogAndByDragAndOneIsRemoved()
        Dim db As AuditConsole.DBAccess = OpenDatabase()
        ' This test uses no main window: the group is made through frmAssignToGroup and the tree
        ' nodes are built directly on the database.
        Dim pc1 As Integer = AddComputer(db, "PC01", "Win32")
        Dim pc2 As Integer = AddComputer(db, "WORKGROUP\PC02", "Win32")
        Dim assign As New AuditConsole.frmAssignToGroup
        assign.LoadGroups(db, pc1)
        ' The new-group button followed by OK puts PC01, for which the groups were loaded, into
        ' New group.
        Invoke(assign, "btnAddNewGroup_Click", Nothing, EventArgs.Empty)
        Invoke(assign, "btnOK_Click", Nothing, EventArgs.Empty)
        Dim grp As Integer = GroupId(db, "New group")
        Dim myGroups As New AuditConsole.NodeMyGroups(db)
        myGroups.Load()
        ' The first child of My groups is the group, and its first child is the group's computer
        ' records node.
        Dim records As AuditConsole.NodeComputerRecords = myGroups.Nodes.Item(0).Nodes.Item(0)

        records.AddAsset("B" & pc2)
        Assert.Equal("Computer records ( 2 )", records.Text)
        Dim windows As AuditConsole.NodeComputerType = records.Nodes(String.Format("Grp{0}MWin32ComputerRecords", grp))
        For Each n As UltraTreeNode In windows.Nodes
            ' Deleting the asset node removes only the group link, so PC02 remains the sole AID in
            ' UserGroupAssets.
            If n.Text = "PC01" Then CType(n, AuditConsole.NodeComputerAsset).Delete()
        Next

        Assert.Equal(pc2.ToString(), db.ExecuteScalar("SELECT AID FROM UserGroupAssets WHERE GroupID = " & grp).ToString())
        ' The records node's text updates without a reload, while the Windows node needs Refresh
        ' before AssetCount is correct.
        Assert.Equal("Computer records ( 1 )", records.Text)
        windows.Refresh()
        Assert.Equal(1, windows.AssetCount)
        db.Shutdown()
    End Sub

    <Fact>
    Public Sub LicenceSavedWithoutANameIsRefused()
        Dim db As AuditConsole.DBAccess = OpenDatabase()
        Dim licence As New AuditConsole.frmSoftwareLicense
        licence.db = db
        licence.EditMode = AuditConsole.frmSoftwareLicense.eMode.Add
        licence.txtVendor.Text = "Vendor"
        ' A name made only of spaces counts as empty.
        licence.txtName.Text = "  "
        licence.txtLicenseSerialNum.Text = "SN-1"

        Invoke(licence, "btnOK_Click", Nothing, EventArgs.Empty)

        ' Refusal leaves three marks: no LicenseMapper row, a prompt in the status bar, and a
        ' disabled OK button.
        Assert.Equal("0", db.ExecuteScalar("SELECT COUNT(*) FROM LicenseMapper").ToString())
        Assert.Equal("Enter 'Name' of license (e.g. Excel)", licence.UltraStatusBar1.Text)
        Assert.False(licence.btnOK.Enabled)
        db.Shutdown()
    End Sub

    <Fact>
    Public Sub OneSeatForSoftwareOnTwoAssetsShowsAsOverUsed()
        WithMainWindow(Sub(main, db)
                           ' Each computer gets the same Office 1.0 package, so a single
                           ' Registry_match on name, vendor and version finds two installs against
                           ' one seat.
                           For Each aid As Object In New Object() {db.ExecuteScalar("SELECT AID FROM Asset WHERE AssetID = 'PC01'"), db.ExecuteScalar("SELECT AID FROM Asset WHERE AssetID = 'PC02'")}
                               db.ExecuteNonQuery("INSERT INTO Win32_RegisteredPackage (AID, RegisteredName, Creator, Version) VALUES (" & aid & ", 'Office', 'Vendor', '1.0')")
                           Next
                           db.ExecuteNonQuery("INSERT INTO LicenseMapper (Name, Vendor, Versions, LicenseType, NumLicenses, LicenseSerialNum, Licensee, Info1, Info2, Info3, Comments) VALUES ('Office', 'Vendor', '1.0', '', 1, 'SN-1', '', '', '', '', '')")
                           Dim licID As String = db.ExecuteScalar("SELECT LicID FROM LicenseMapper").ToString()
                           db.ExecuteNonQuery("INSERT INTO LicenseMapperDetails (LicID, MapperType, Message, Value1, Value2, Value3, Value4) VALUES (" & licID & ", 'Registry_match', '', 'Office', 'Vendor', '1.0', '')")

                           Invoke(main, "RebuildSoftwareLicenseRecords", True)
                           Dim licences As UltraTreeNode = Field(main, "nNodeLic")
                           ' Two used against one seat owned gives ( 2 / 1 ) in the version node
                           ' beneath the licence tree.
                           Assert.Equal("1.0 - SN-1 ( 2 / 1 )", licences.Nodes(0).Nodes(0).Nodes(0).Text)

                           Assert.True(CBool(Invoke(main, "GenSoftwareLicenseDetailReport", licID)))
                           Dim report As DataTable = CType(Field(main, "m_CurrentDS"), DataSet).Tables(0)
                           ' The report's difference is seats minus installs: 1 - 2 = -1.
                           Assert.Equal(-1, CInt(report.Rows(0)("plus or minus")))
                       End Sub)
    End Sub

#Region "Helpers"

    Private Shared Function OpenDatabase() As AuditConsole.DBAccess
        ' A new database is made on each call, so calling OpenDatabase a second time in one test
        ' would replace the first database.
        TestDatabase.NewJetDatabase()
        Dim db As New AuditConsole.DBAccess
        db.ConnectionString = AuditConsole.UserSettings.DataBaseConnection
        Return db
    End Function

    ''' <summary>A computer added as the Add computer dialog adds it; returns its AID.</summary>
    Private Shared Function AddComputer(ByVal db As AuditConsole.DBAccess, ByVal assetID As String, ByVal assetType As String) As Integer
        ' ManualAddAsset must return an empty string; any other text fails the test at this point.
        Assert.Equal("", AuditConsole.Utils.ManualAddAsset(db, assetID, assetType, "", "", "", "", "", "", "", ""))
        ' The AID is looked up by AssetID, so AssetIDs must be unique within a test.
        Return CInt(db.ExecuteScalar("SELECT AID FROM Asset WHERE AssetID = '" & assetID & "'"))
    End Function

    ''' <summary>The grid control that shows the main grid's rows.</summary>
    Private Shared Function FindGrid(ByVal parent As Control) As DataGridView
        ' The search is depth-first and returns the first visible DataGridView it finds, or
        ' Nothing if there is none.
        For Each c As Control In parent.Controls
            If TypeOf c Is DataGridView AndAlso c.Visible Then Return c
            Dim inner As DataGridView = FindGrid(c)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    Private Shared Function GroupId(ByVal db As AuditConsole.DBAccess, ByVal title As String) As Integer
        Return CInt(db.ExecuteScalar("SELECT GroupID FROM UserGroups WHERE Title = '" & title & "'"))
    End Function

    ''' <summary>A new database with two computers, and the main window shown and started on it, for the work given.</summary>
    Private Shared Sub WithMainWindow(ByVal work As Action(Of AuditConsole.frmMain, AuditConsole.DBAccess))
        Dim db As AuditConsole.DBAccess = OpenDatabase()
        AddComputer(db, "PC01", "Win32")
        AddComputer(db, "PC02", "Win32")
        ' Both flags are set before the window is created and shown, so they are already in force
        ' when it starts.
        AuditConsole.UserSettings.FirstTimeAppRun = False
        AuditConsole.UserSettings.SelfAuditNetworkScan = False
        Dim main As New AuditConsole.frmMain
        ' Showing the window inside Respond answers any message or About form raised at start-up,
        ' and the 4 s pump gives the start-up work time to run.
        Respond(Sub()
                    main.Show()
                    PumpUntil(Function() False, 4000)
                End Sub)
        Try
            work(main, db)
        Finally
            ' Closing inside Respond answers any question asked on close with No, and Finally
            ' still shuts the database down if the work failed.
            Respond(Sub() main.Close())
            db.Shutdown()
        End Try
    End Sub

    ''' <summary>The main window's command for this tool key, as its menus call it.</summary>
    Private Shared Sub Cmds(ByVal main As AuditConsole.frmMain, ByVal key As String)
        ' Any question a command asks is answered No, so tests needing Yes call Respond
        ' themselves.
        Respond(Sub() Invoke(main, "Cmds", key))
    End Sub

    ''' <summary>Runs the action while answering the console's dialogs: messages and About with OK, questions with the given answer.</summary>
    Private Shared Sub Respond(ByVal action As Action, Optional ByVal answer As DialogResult = DialogResult.No)
        ' The running flag is shared with the watcher thread, which polls every 50 ms over a copy
        ' of OpenForms so the list can change while it is being checked.
        Dim running As Boolean = True
        Dim watcher As New Thread(Sub()
                                      While running
                                          For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                              If f.Visible AndAlso f.Tag IsNot "answered" AndAlso (TypeOf f Is AuditConsole.frmShowMessage OrElse TypeOf f Is AuditConsole.frmAbout OrElse TypeOf f Is AuditConsole.frmYesNo) Then
                                                  ' The Tag marks a form as already handled, so each
                                                  ' form gets one answer. DialogResult is then set
                                                  ' through BeginInvoke, on the form's own thread.
                                                  f.Tag = "answered"
                                                  Dim result As DialogResult = If(TypeOf f Is AuditConsole.frmYesNo, answer, DialogResult.OK)
                                                  f.BeginInvoke(Sub() f.DialogResult = result)
                                              End If
                                          Next
                                          Thread.Sleep(50)
                                      End While
                                  End Sub)
        ' As a background thread, the watcher cannot keep the process alive on its own.
        watcher.IsBackground = True
        watcher.Start()
        Try
            action()
            ' A further 500 ms of pumping lets dialogs raised by work the action posted be
            ' answered before the watcher stops.
            PumpUntil(Function() False, 500)
        Finally
            running = False
            ' Joining ensures no watcher is still running when the next Respond call starts.
            watcher.Join()
        End Try
    End Sub

    Private Shared Sub PumpUntil(ByVal done As Func(Of Boolean), ByVal milliseconds As Integer)
        ' The loop ends at the deadline or as soon as done returns True, so Function() False waits
        ' for the full time.
        Dim until As Date = Date.Now.AddMilliseconds(milliseconds)
        While Date.Now < until AndAlso Not done()
            Application.DoEvents()
            Application.RaiseIdle(EventArgs.Empty)   ' as the console's message loop does; Mono's DoEvents does not
            Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>Calls a member that is private to the console's form, as its own handlers call it.</summary>
    Private Shared Function Invoke(ByVal target As Object, ByVal name As String, ParamArray args As Object()) As Object
        Try
            ' The method is found by name alone across public and non-public instance members, and
            ' the arguments must fit its parameters.
            Return target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(target, args)
        Catch ex As TargetInvocationException
            ' The inner exception is rethrown so the test reports the handler's own error instead
            ' of the reflection wrapper.
            Throw ex.InnerException
        End Try
    End Function

    Private Shared Function Field(ByVal target As Object, ByVal name As String) As Object
        ' Only non-public instance fields are searched, which is what the console form's private
        ' fields need.
        Return target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(target)
    End Function

#End Region
End Class
