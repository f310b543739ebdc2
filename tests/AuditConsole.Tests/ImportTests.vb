' Builds .inv files from generated agent XML, loads them through each console import path against
' a fresh Jet database, and checks the rows, files and message boxes that result. Tests steer the
' import paths through the shared AuditConsole.UserSettings values (InvLocations and the AutoLoad
' flags), which they set before the call that reads them. Every database access opens its own
' DBAccess on UserSettings.DataBaseConnection and shuts it down afterwards. Form tests keep the
' test thread inside ShowDialog while a background thread drives the controls through Invoke.
Imports System.Threading
Imports System.Windows.Forms

' Importing inventory (.inv) files: headless (/E), the Import audit data form (by hand and scheduled),
' the load dialog of Select and load, export to .inv and back, the demo's asset limit, and what a load
' records besides the asset (changes, captured files, its report to the main window).
Public Class ImportTests

    ' An agent's audit of one machine (or of each of a comma-separated list) as XML, turned into an .inv
    ' file by the codec the XML to inv tool uses.
    Private Shared Function WriteInv(ByVal folder As String, ByVal assetID As String, Optional ByVal memory As String = "1024", Optional ByVal software As String = "") As String
        ' Replacing the backslash keeps "WORKGROUP\PC01" a single file name, "WORKGROUP_PC01", in
        ' the folder rather than a subfolder path. A list keeps its commas in the name, so every
        ' machine in it lands in one file.
        Dim name As String = Path.Combine(folder, assetID.Replace("\", "_"))
        Dim machines As String = ""
        ' Each id goes unescaped into its own AuditMachine element, so ids must not hold XML
        ' markup characters.
        For Each id As String In assetID.Split(","c)
            machines &= "<AuditMachine><HardwareAudit>" &
                "<Admin><AssetID>" & id & "</AssetID><AssetType>Win32</AssetType><AuditDateTime>3 Feb 2025 10:20:30</AuditDateTime><NetworkAudit>1</NetworkAudit></Admin>" &
                "<Win32_ComputerSystem><PC_Name>" & id & "</PC_Name><PC_TotalPhysicalMemory>" & memory & "</PC_TotalPhysicalMemory></Win32_ComputerSystem>" &
                "</HardwareAudit><SoftwareAudit>" & software & "</SoftwareAudit></AuditMachine>"
        Next
        File.WriteAllText(name & ".xml", "<?xml version=""1.0"" ?><galnoFen><Source>RemoteAudit</Source>" & machines & "</galnoFen>")
        ' Compress reports failure as False, which fails the test here instead of later. Deleting
        ' the .xml afterwards leaves only .inv files, which the tests that wait for an empty
        ' folder depend on.
        Assert.True(New LZW.Codec().Compress(name & ".xml", name & ".inv"))
        File.Delete(name & ".xml")
        Return name & ".inv"
    End Function

    ' A new database, with the demo licence and the asset count the console sets before it loads.
    Private Shared Sub NewDatabase()
        TestDatabase.NewJetDatabase()
        ' SetLicenceDetails can raise frmShowMessage boxes, so it runs inside Dialogs.CloseEach,
        ' which the tests use to dismiss those boxes and count them.
        Dialogs.CloseEach(Of AuditConsole.frmShowMessage)(Sub() AuditConsole.Utils.SetLicenceDetails())
        Dim db As New AuditConsole.DBAccess
        db.ConnectionString = AuditConsole.UserSettings.DataBaseConnection
        AuditConsole.Utils.UpdateAssetTotal(db)
        db.Shutdown()
    End Sub

    Private Shared Function NewFolder() As String
        ' The "N" format gives 32 hex digits with no hyphens, so each call returns a new folder
        ' and no test sees another test's files.
        Dim folder As String = Path.Combine(Path.GetTempPath(), "invs" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    Private Shared Function Query(ByVal sql As String) As String
        Dim db As New AuditConsole.DBAccess
        db.ConnectionString = AuditConsole.UserSettings.DataBaseConnection
        Try
            ' The scalar comes back as a String, which is why the tests compare counts with "2"
            ' and flags with "0" or "-1"; Finally shuts the connection down even when the query
            ' throws.
            Return db.ExecuteScalar(sql)
        Finally
            db.Shutdown()
        End Try
    End Function

    ' One file loaded in its own transaction, as every import path does.
    Private Shared Function Load(ByVal inv As String, Optional ByVal hWnd As IntPtr = Nothing) As AuditConsole.LoadAsset
        Dim db As New AuditConsole.DBAccess
        db.ConnectionString = AuditConsole.UserSettings.DataBaseConnection
        Dim loader As New AuditConsole.LoadAsset(Nothing, inv, db, hWnd)
        ' The transaction starts after the loader is built and is committed even for a bad file,
        ' because LoadINVFile reports failure through Result and BadFile rather than by throwing.
        db.BeginTransaction()
        loader.LoadINVFile()
        db.Commit()
        db.Shutdown()
        Return loader
    End Function

    Private Shared Sub WaitFor(ByVal done As Func(Of Boolean))
        ' Polls every 100 ms; after 60 seconds the Assert fails with "timed out" instead of
        ' hanging the run.
        Dim until As Date = Date.Now.AddSeconds(60)
        While Not done()
            Assert.True(Date.Now < until, "timed out")
            Thread.Sleep(100)
        End While
    End Sub

    Private Shared Function OnUI(Of T)(ByVal form As Form, ByVal f As Func(Of T)) As T
        ' Invoke runs the function synchronously on the form's UI thread and returns Object, so
        ' the cast restores T; the driver threads read controls only this way.
        Return CType(form.Invoke(f), T)
    End Function

    <Fact>
    Public Sub HeadlessImportLoadsTheFilesOfEveryLocationAndSkipsABadOne()
        ' Only the bare database is created here, with no licence details set.
        TestDatabase.NewJetDatabase()
        Dim first As String = NewFolder(), second As String = NewFolder()
        WriteInv(first, "WORKGROUP\PC01,WORKGROUP\PC03")
        File.WriteAllText(Path.Combine(second, "bad.inv"), "not an inventory")
        WriteInv(second, "WORKGROUP\PC02")
        ' Locations are separated by ";"; the middle one does not exist, and the last folder also
        ' holds a file that is not an inventory.
        AuditConsole.UserSettings.InvLocations = first & ";" & Path.Combine(first, "missing") & ";" & second
        AuditConsole.UserSettings.AutoLoad_DeleteFileAfterImport = True

        ' /C: each machine is stripped from its file as it is loaded
        Dim shown As Integer = Dialogs.CloseEach(Of AuditConsole.frmShowMessage)(Sub() AuditConsole.Utils.LoadInvFilesAndExit(True))

        ' The whole run, including the missing location and the bad file, is expected to show
        ' exactly one message box.
        Assert.Equal(1, shown)
        Assert.Equal("3", Query("SELECT COUNT(*) FROM Asset WHERE AssetID IN ('WORKGROUP\PC01', 'WORKGROUP\PC02', 'WORKGROUP\PC03')"))
        Assert.Equal(New Date(2025, 2, 3, 10, 20, 30), Date.Parse(Query("SELECT AuditDateTime FROM Admin WHERE AssetID = 'WORKGROUP\PC02'")))
        ' The first file held two machines, so the folder empties only once both of them are
        ' loaded.
        Assert.Empty(Directory.GetFiles(first))
    End Sub

    <Fact>
    Public Sub ImportAuditDataFormImportsTheCheckedFilesAndMarksABadOne()
        NewDatabase()
        Dim folder As String = NewFolder(), later As String = NewFolder()
        WriteInv(folder, "WORKGROUP\PC01")
        WriteInv(folder, "WORKGROUP\PC02")
        File.WriteAllText(Path.Combine(later, "bad.inv"), "not an inventory")
        AuditConsole.UserSettings.InvLocations = folder & ";" & later
        ' The form is built on the test thread, and ShowDialog runs its message loop until
        ' btnClose closes it, while the driver thread does the clicking.
        Dim form As New AuditConsole.frmInventoryUpdate
        Dim badRecords As Object = Nothing
        Dim driver As New Thread(Sub()
                                     ' Three rows means the two good files plus bad.inv from the
                                     ' second location have all been listed.
                                     WaitFor(Function() form.IsHandleCreated AndAlso OnUI(form, Function() form.UltraGrid1.Rows.Count) = 3)
                                     form.Invoke(New MethodInvoker(Sub() form.btnAll.PerformClick()))
                                     form.Invoke(New MethodInvoker(Sub() form.btnStartUpdate.PerformClick()))
                                     ' The driver waits for both an empty folder and a disabled
                                     ' Stop button, so it reads the grid only after the bad file
                                     ' has been processed.
                                     WaitFor(Function() Directory.GetFiles(folder).Length = 0 AndAlso OnUI(form, Function() Not form.btnStopUpdate.Enabled))
                                     ' Cell 4 holds the file name and cell 1 the status text read
                                     ' for it.
                                     badRecords = OnUI(form, Function() form.UltraGrid1.Rows.Single(Function(r) r.Cells(4).Text = "bad.inv").Cells(1).Value)
                                     form.Invoke(New MethodInvoker(Sub() form.btnClose.PerformClick()))
                                 End Sub)
        ' As a background thread, a driver stuck in WaitFor cannot keep the test process alive.
        driver.IsBackground = True
        driver.Start()
        Try
            Assert.Equal(DialogResult.OK, form.ShowDialog())
            driver.Join()
        Finally
            form.Shutdown()
            form.ShutdownDB()
        End Try

        Assert.Equal("Bad file", badRecords)
        Assert.Equal("2", Query("SELECT COUNT(*) FROM Asset"))
        Assert.Equal("0", Query("SELECT Successful FROM ImportHistory WHERE ImportFile LIKE '%bad.inv'"))
        ' A failed file is logged with Successful 0 and AID -1, alongside the two successful rows.
        Assert.Equal("-1", Query("SELECT AID FROM ImportHistory WHERE ImportFile LIKE '%bad.inv'"))
        Assert.Equal("2", Query("SELECT COUNT(*) FROM ImportHistory WHERE Successful = 1"))
    End Sub

    <Fact>
    Public Sub ScheduledImportLoadsAndDeletesEveryFileWithoutTheFormShown()
        NewDatabase()
        Dim folder As String = NewFolder()
        WriteInv(folder, "WORKGROUP\PC01")
        WriteInv(folder, "WORKGROUP\PC02")
        AuditConsole.UserSettings.InvLocations = folder
        ' what /U sets at the start
        AuditConsole.UserSettings.AutoLoad_DeleteFileAfterImport = True
        ' With RunState set, merely constructing the form starts the load, so it is never shown.
        AuditConsole.UserSettings.AutoLoad_RunState = True

        Dim form As New AuditConsole.frmInventoryUpdate
        Try
            ' Waiting on IsLoadingAsset as well keeps Shutdown from running while a load is still
            ' in progress after the folder has emptied.
            WaitFor(Function() Directory.GetFiles(folder).Length = 0 AndAlso Not form.IsLoadingAsset)
        Finally
            form.Shutdown()
            form.ShutdownDB()
        End Try

        Assert.Equal("2", Query("SELECT COUNT(*) FROM Asset"))
    End Sub

    ' Select and load hands each chosen file to this dialog; the load reports to the main window.
    <Fact>
    Public Sub LoadDialogLoadsTheFileAndReportsToTheMainWindow()
        NewDatabase()
        Dim inv As String = WriteInv(NewFolder(), "WORKGROUP\PC01")
        Using main As New MainWindow
            Dim dialog As New AuditConsole.frmLoadAsset
            ' The dialog is given a real window handle, so the message the load posts has
            ' somewhere to arrive.
            dialog.Main_hWnd = main.Handle
            dialog.InvFileToLoad = inv

            Assert.Equal(DialogResult.OK, dialog.ShowDialog())
            WaitFor(Function()
                        ' A posted message reaches WndProc only while messages are pumped, hence
                        ' DoEvents on every poll.
                        Application.DoEvents()
                        Return main.Posted.Contains(AuditConsole.Msg.WM_TREE_REFRESH_REQUIRED)
                    End Function)

            Assert.Equal("WORKGROUP\PC01", dialog.AssetID)
            Assert.Equal(dialog.AID.ToString(), Query("SELECT AID FROM Asset WHERE AssetID = 'WORKGROUP\PC01'"))
        End Using
    End Sub

    Private Class MainWindow
        Inherits Form
        Public ReadOnly Posted As New List(Of Integer)
        Protected Overrides Sub WndProc(ByRef m As Message)
            ' Numbers from 1024 (WM_USER) up are the application-defined range. Every other
            ' message is passed to the base class untouched, so the window still behaves normally.
            If m.Msg >= 1024 Then Posted.Add(m.Msg)
            MyBase.WndProc(m)
        End Sub
    End Class

    <Fact>
    Public Sub ExportedAssetIsImportedAgainWithItsValues()
        NewDatabase()
        ' An empty Result means the load succeeded; the memory is set to 2048 so the round trip
        ' can be checked.
        Assert.Equal("", Load(WriteInv(NewFolder(), "WORKGROUP\PC01", "2048")).Result)
        Dim folder As String = NewFolder()
        Dim export As New AuditConsole.frmExportAssetData
        export.db = New AuditConsole.DBAccess
        export.db.ConnectionString = AuditConsole.UserSettings.DataBaseConnection
        export.ExportPath = folder
        export.ShowDialog()
        export.db.Shutdown()

        ' Recreating the database means every value read afterwards can only have come from the
        ' exported file, which the export names with the backslash turned into "_".
        NewDatabase()
        Dim loader As AuditConsole.LoadAsset = Load(Path.Combine(folder, "WORKGROUP_PC01.inv"))

        Assert.Equal("", loader.Result)
        Assert.Equal(New Date(2025, 2, 3, 10, 20, 30), Date.Parse(Query("SELECT AuditDateTime FROM Admin WHERE AssetID = 'WORKGROUP\PC01'")))
        Assert.Equal("2048", Query("SELECT PC_TotalPhysicalMemory FROM Win32_ComputerSystem WHERE AID = " & loader.AID))
    End Sub

    <Fact>
    Public Sub ReloadRecordsTrackedChangesAndKeepsCapturedFiles()
        NewDatabase()
        Dim folder As String = NewFolder()
        ' "hi" written as the agent writes a file's bytes: two letters 'a'..'p' a byte
        Dim captured As String = "<CapturedFile><FullFileName>C:\Windows\hosts.txt</FullFileName><FileContents>gigj</FileContents></CapturedFile>"
        Load(WriteInv(folder, "WORKGROUP\PC01", "1024", captured))
        Dim saved As String = Query("SELECT LocalFileName FROM CapturedFile WHERE FullFileName = 'C:\Windows\hosts.txt'")
        ' The second load of the same asset changes memory from 1024 to 2048 and carries no
        ' captured file.
        Dim loader As AuditConsole.LoadAsset = Load(WriteInv(folder, "WORKGROUP\PC01", "2048"))

        Assert.EndsWith("_hosts.txt", saved)
        ' The captured file must survive the reload in the asset's folder under UserBase.
        Assert.Equal("hi", File.ReadAllText(Path.Combine(AuditConsole.UserSettings.UserBase, "Captured Files", "WORKGROUP_PC01", saved)))
        Assert.Equal("", loader.Result)
        ' This shared suffix picks out the one Changes row for the memory column, which the next
        ' three queries read.
        Dim change As String = " FROM Changes WHERE AID = " & loader.AID & " AND TableName = 'Win32_ComputerSystem' AND ColumnName = 'PC_TotalPhysicalMemory'"
        Assert.Equal("1024", Query("SELECT OldValue" & change))
        Assert.Equal("2048", Query("SELECT NewValue" & change))
        Assert.Equal("Physical memory changed", Query("SELECT Description" & change))
    End Sub

    <Fact>
    Public Sub BadFilesAreReportedAndLoadNothing()
        NewDatabase()
        Dim folder As String = NewFolder()
        Dim notXml As String = Path.Combine(folder, "bad.inv")
        File.WriteAllText(notXml, "not an inventory")
        ' A valid .inv is given an .xml extension, so it is refused on its name alone, with the
        ' exact message asserted below.
        Dim wrongName As String = Path.ChangeExtension(WriteInv(folder, "WORKGROUP\PC01"), ".xml")
        File.Move(Path.ChangeExtension(wrongName, ".inv"), wrongName)

        Dim bad As AuditConsole.LoadAsset = Load(notXml)
        Dim named As AuditConsole.LoadAsset = Load(wrongName)

        Assert.True(bad.BadFile)
        Assert.NotEqual("", bad.Result)
        Assert.True(named.BadFile)
        Assert.Equal("name of document must end with '.inv'", named.Result)
        Assert.Equal("0", Query("SELECT COUNT(*) FROM Asset"))
    End Sub

    ' The unlicensed demo takes 100 assets: a new 101st is refused on every import path, an update is not.
    <Fact>
    Public Sub DemoRefusesANewAssetPastItsLimit()
        ' No licence details are set, so the console runs as the demo.
        TestDatabase.NewJetDatabase()
        Dim db As New AuditConsole.DBAccess
        db.ConnectionString = AuditConsole.UserSettings.DataBaseConnection
        For i As Integer = 1 To 100
            ' Format "000" pads to three digits, so the rows run PC001 to PC100 and the table is
            ' exactly at the limit.
            db.ExecuteNonQuery("INSERT INTO Asset (AssetID, AssetType) VALUES ('WORKGROUP\PC" & i.ToString("000") & "', 'Win32')")
        Next
        db.Shutdown()
        Dim folder As String = NewFolder()
        Dim refused As String = WriteInv(folder, "WORKGROUP\PC101")
        AuditConsole.UserSettings.InvLocations = folder
        AuditConsole.UserSettings.AutoLoad_DeleteFileAfterImport = True
        Dim shown As Integer

        ' Headless import without /C refuses PC101, which leaves its file in place even though
        ' delete-after-import is on.
        shown = Dialogs.CloseEach(Of AuditConsole.frmShowMessage)(Sub() AuditConsole.Utils.LoadInvFilesAndExit(False))
        Dim dialog As New AuditConsole.frmLoadAsset
        dialog.InvFileToLoad = WriteInv(NewFolder(), "WORKGROUP\PC102")
        shown += Dialogs.CloseEach(Of AuditConsole.frmShowMessage)(Sub() dialog.ShowDialog())
        Dim update As AuditConsole.LoadAsset = Load(WriteInv(NewFolder(), "WORKGROUP\PC100"))

        ' One message box is expected from each refusing path.
        Assert.Equal(2, shown)
        Assert.True(File.Exists(refused))
        Assert.True(dialog.LicenceLimitReached)
        Assert.Equal("", update.Result)
        Assert.Equal("100", Query("SELECT COUNT(*) FROM Asset"))
        ' Loading PC100 updates the existing row: the asset count stays 100 and its
        ' computer-system data is added.
        Assert.Equal("1", Query("SELECT COUNT(*) FROM Win32_ComputerSystem WHERE AID = " & update.AID))
    End Sub

    <Fact>
    Public Sub InvViewerRefusesToSaveXmlInTheDemo()
        TestDatabase.LoadSettings()
        Dialogs.CloseEach(Of AuditConsole.frmShowMessage)(Sub() AuditConsole.Utils.SetLicenceDetails())
        Using viewer As New AuditConsole.frmInvFileToXML
            ' btnSave_Click is private, so reflection with Instance Or NonPublic reaches it; it is
            ' invoked with btnSave as the sender, as a click would.
            Dim save As Reflection.MethodInfo = GetType(AuditConsole.frmInvFileToXML).GetMethod("btnSave_Click", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)

            Dim shown As Integer = Dialogs.CloseEach(Of AuditConsole.frmShowMessage)(Sub() save.Invoke(viewer, New Object() {viewer.btnSave, EventArgs.Empty}))

            Assert.Equal(1, shown)
        End Using
    End Sub

    <Fact>
    Public Sub InvViewerRefusesAFileItCannotExpandAndKeepsNoEarlierOneUnderItsName()
        TestDatabase.LoadSettings()
        Dim folder As String = NewFolder()
        Dim good As String = WriteInv(folder, "WORKGROUP\PC01")
        Dim notes As String = Path.Combine(folder, "notes.inv")
        ' About 11 KB of plain text with an .inv name, which the viewer cannot expand.
        File.WriteAllText(notes, String.Concat(Enumerable.Repeat("This is not an inventory file at all. ", 300)))
        Using viewer As New AuditConsole.frmInvFileToXML
            Dim shown As Integer
            PickFile(good, Sub() viewer.Show())
            Assert.Contains("WORKGROUP_PC01.inv", viewer.Text)

            PickFile(notes, Sub() shown = Dialogs.CloseEach(Of AuditConsole.frmShowMessage)(Sub() viewer.btnBrowse.PerformClick()))

            Assert.Equal(1, shown)
            Assert.DoesNotContain("notes.inv", viewer.Text)
        End Using
    End Sub

    ''' <summary>Runs the action, and answers the open-file dialog it shows as a user does: types the file's name and clicks Open.</summary>
    Private Shared Sub PickFile(ByVal file As String, ByVal action As Action)
        ' Forms other than the file dialog, identified by the type name "DialogForm", are left
        ' alone; the file name goes into the first empty combo box.
        OptionsTests.Answer(Of Form)(action, Sub(f)
                                                 If f.GetType().Name <> "DialogForm" Then Return
                                                 f.Controls.OfType(Of ComboBox)().First(Function(c) c.Text = "").Text = file
                                                 f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open").PerformClick()
                                             End Sub)
    End Sub
End Class
