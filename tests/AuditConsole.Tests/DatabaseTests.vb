' Tests the console's database layer and its database commands against a new Jet database from
' TestDatabase.NewJetDatabase, which also points UserSettings at it. Direct tests open their own
' DBAccess and end with Shutdown. UI tests go through WithMainWindow, which shows frmMain with
' message and About boxes closed by Dialogs.CloseEach, and through Click, which presses a menu
' item and then pumps messages. Answer fills in a dialog from a watcher thread while the test
' thread waits inside that dialog's modal loop. JetUtils runs as a separate mono process whose
' exit code is the result.
Imports System.Threading
Imports System.Windows.Forms
Imports AuditConsole

' Create, open and read a database through the console's own code.
Public Class DatabaseTests
    <Fact>
    Public Sub NewDatabaseHasTheVersionTheConsoleExpects()
        Dim connection As String = TestDatabase.NewJetDatabase()

        ' "UpToDate" from GetUpgradeFile means the version read from the new database needs no
        ' upgrade step.
        Assert.Equal("UpToDate", AuditConsole.Utils.GetUpgradeFile(AuditConsole.Utils.GetDBVersion(connection)))
    End Sub

    ' ---- The database layer as DBAccess uses it ----

    <Fact>
    Public Sub DateWrittenAsTheConsoleFormatsItIsReadBackAndCompared()
        Dim db As DBAccess = OpenNewDatabase()
        Dim audited As New Date(2007, 3, 14, 15, 9, 26)
        ' SQLDateFormat turns the date into a literal for this database's SQL, which is read back
        ' as an equal Date.
        db.ExecuteNonQuery("INSERT INTO Asset (AssetID, AssetType, LastUpdateAnyRelated) VALUES ('PC1', 'Win32', " & Utils.SQLDateFormat(db, audited) & ")")

        Dim dt As New DataTable
        db.FillDataTable("SELECT LastUpdateAnyRelated FROM Asset WHERE AssetID = 'PC1'", dt)
        Assert.Equal(audited, dt.Rows(0)(0))
        ' A bound one day earlier matches and a bound one second later does not, so the comparison
        ' keeps whole seconds.
        Assert.Equal("1", db.ExecuteScalar("SELECT COUNT(*) FROM Asset WHERE LastUpdateAnyRelated > " & Utils.SQLDateFormat(db, audited.AddDays(-1))))
        Assert.Equal("0", db.ExecuteScalar("SELECT COUNT(*) FROM Asset WHERE LastUpdateAnyRelated > " & Utils.SQLDateFormat(db, audited.AddSeconds(1))))
        db.Shutdown()
    End Sub

    <Fact>
    Public Sub DivisionIsJetsFloatingOneAndTextMatchesIgnoreCase()
        Dim db As DBAccess = OpenNewDatabase()
        db.ExecuteNonQuery("INSERT INTO SWSignatureData (AID, FileName, [Size], Magic) VALUES (1, 'Writer.EXE', 1536, 7)")
        db.ExecuteNonQuery("INSERT INTO Asset (AssetID, AssetType) VALUES ('PC-Mixed', 'Win32')")

        ' 1536 / 1024 gives 1.5, not 1, so Jet's / does not truncate integers.
        Assert.Equal(1.5, CDbl(db.ExecuteScalar("SELECT [Size]/1024 FROM SWSignatureData")))
        ' 'writer.exe' finds 'Writer.EXE', and the IN and = tests below likewise ignore case.
        Assert.Equal("1", db.ExecuteScalar("SELECT COUNT(*) FROM SWSignatureData WHERE FileName = 'writer.exe'"))
        Assert.Equal("1", db.ExecuteScalar("SELECT COUNT(*) FROM Asset WHERE AssetID IN ('pc-mixed') AND AssetType = 'WIN32'"))
        db.Shutdown()
    End Sub

    <Fact>
    Public Sub TableSchemaGivesTheTypesAndSizesOfATableAndTheStoredQuery()
        Dim db As DBAccess = OpenNewDatabase()
        Dim asset As DataTable = Nothing
        ' TableSchema fills the table passed ByRef, so it starts as Nothing.
        db.TableSchema("Asset", asset)

        ' Rows are keyed by ColumnName, and ToDictionary throws if two columns share a name.
        Dim layout As Dictionary(Of String, DataRow) = asset.Rows.Cast(Of DataRow).ToDictionary(Function(r) CStr(r("ColumnName")))
        Assert.Equal(New String() {"AID", "AssetID", "AssetType", "NetworkAudit", "LastUpdateAnyRelated"}, layout.Keys.ToArray())
        ' DataType and ColumnSize come back as Decimal, which is why the expected values use CDec
        ' and 255D.
        Assert.Equal(CDec(DBAccess.Data_Types.typeInt32), layout("AID")("DataType"))
        Assert.Equal(CDec(DBAccess.Data_Types.typeString), layout("AssetID")("DataType"))
        Assert.Equal(255D, layout("AssetID")("ColumnSize"))
        Assert.Equal(CDec(DBAccess.Data_Types.typeInt16), layout("NetworkAudit")("DataType"))
        Assert.Equal(CDec(DBAccess.Data_Types.typeDateTime), layout("LastUpdateAnyRelated")("DataType"))

        Dim view As DataTable = Nothing
        ' A stored query has a schema too, so its computed column FullPath is listed.
        db.TableSchema("SWPackageAndWin32FoundFiles", view)
        Assert.Contains("FullPath", view.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("ColumnName"))))
        db.Shutdown()
    End Sub

    <Fact>
    Public Sub AFailingStatementIsTriedFourTimesThenGivesNoResultAndAFailingQueryThrows()
        Dim db As DBAccess = OpenNewDatabase()
        ' ExecuteNonQuery returns the affected row count as text: "1" for one row inserted.
        Assert.Equal("1", db.ExecuteNonQuery("INSERT INTO LicenseTypes (LicenseType) VALUES ('Campus')"))

        ' Jet's keys ignore case, so 'CAMPUS' breaks the key: four tries 500 ms apart, then "" and no exception.
        Dim watch As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
        Assert.Equal("", db.ExecuteNonQuery("INSERT INTO LicenseTypes (LicenseType) VALUES ('CAMPUS')"))
        ' The 1900 ms floor shows the failing insert waited between its tries rather than failing
        ' at once.
        Assert.True(watch.ElapsedMilliseconds >= 1900, "retried for " & watch.ElapsedMilliseconds & " ms")

        ' A query with no rows gives Nothing, not "".
        Assert.Null(db.ExecuteScalar("SELECT LicenseType FROM LicenseTypes WHERE LicenseType = 'Nothing like it'"))
        ' A query that fails all four times reports its error: it is no empty result.
        Assert.Contains("NoSuchTable", Assert.ThrowsAny(Of Runtime.InteropServices.ExternalException)(Sub() db.FillDataTable("SELECT * FROM NoSuchTable", New DataTable)).Message)
        Assert.Contains("NoSuchTable", Assert.ThrowsAny(Of Runtime.InteropServices.ExternalException)(Sub() db.ExecuteScalar("SELECT COUNT(*) FROM NoSuchTable")).Message)
        ' Only the first insert stored a row, and 'campus' finds it because the match ignores
        ' case.
        Assert.Equal("1", db.ExecuteScalar("SELECT COUNT(*) FROM LicenseTypes WHERE LicenseType = 'campus'"))
        db.Shutdown()
    End Sub

    ' ---- Create, open, upgrade, compact, import, Access and JetUtils ----

    <Fact>
    Public Sub DatabaseNewAndOpenFromTheFileMenuSwitchTheConsoleToThatDatabase()
        ' The first database's connection string is kept so that reopening it later can be
        ' compared exactly.
        Dim first As String = TestDatabase.NewJetDatabase()
        Dim folder As String = AuditConsole.UserSettings.UserBase
        Dim catalogs As String = Path.Combine(folder, "SQLServer")
        ' The test expects a SQL database created by the console to appear as a .sqlite file in
        ' this folder.
        Environment.SetEnvironmentVariable("AUDIT_SQLSERVER_DIR", catalogs)
        Try
            WithMainWindow(
                Sub(main)
                    ' Answer wraps the menu click, so the dialog is filled in while ID_New waits
                    ' in its modal loop.
                    Answer(Of frmOpenDatabase)(Sub() Click(main, "ID_New"),
                                               Sub(dlg)
                                                   dlg.DBTypeSelected = frmOpenDatabase.dbType.SQL
                                                   dlg.SQLServerName = "127.0.0.1"
                                                   dlg.SQLDatabaseName = "Audit2"
                                                   dlg.SQLSecurityToUse = frmOpenDatabase.SQLSecurityMode.Integrated
                                                   dlg.btnOpen.PerformClick()
                                               End Sub)
                    Assert.True(File.Exists(Path.Combine(catalogs, "Audit2.sqlite")))
                    ' The connection now names the new catalog, and that database is at the
                    ' current version.
                    Assert.Contains("Initial Catalog='Audit2'", AuditConsole.UserSettings.DataBaseConnection)
                    Assert.Equal("UpToDate", Utils.GetUpgradeFile(Utils.GetDBVersion(AuditConsole.UserSettings.DataBaseConnection)))

                    ' A bare Jet file name goes in the user's databases folder, a path the console
                    ' joins with backslashes and hands to JetUtils.
                    Directory.CreateDirectory(Path.Combine(folder, AuditConsole.UserSettings.DatabasesFolder))
                    ' AndAlso keeps this False once the Open button has been seen disabled,
                    ' including when the dialog is answered a second time.
                    Dim createWithoutName As Boolean = True
                    Answer(Of frmOpenDatabase)(Sub() Click(main, "ID_New"),
                                               Sub(dlg)
                                                   createWithoutName = createWithoutName AndAlso dlg.btnOpen.Enabled
                                                   dlg.DBTypeSelected = frmOpenDatabase.dbType.Jet
                                                   dlg.JetFileName = "second.mdb"
                                                   dlg.btnOpen.PerformClick()
                                               End Sub)
                    ' Open was disabled before a file name was given.
                    Assert.False(createWithoutName)
                    ' The stored path joins folder and file with a backslash.
                    Assert.Contains("\second.mdb'", AuditConsole.UserSettings.DataBaseConnection)
                    Assert.Equal("UpToDate", Utils.GetUpgradeFile(Utils.GetDBVersion(AuditConsole.UserSettings.DataBaseConnection)))
                    ' Creating second.mdb also creates second_Software.mdb beside it.
                    Assert.True(File.Exists(Path.Combine(folder, AuditConsole.UserSettings.DatabasesFolder, "second_Software.mdb")))

                    Answer(Of frmOpenDatabase)(Sub() Click(main, "ID_Open"),
                                               Sub(dlg)
                                                   dlg.DBTypeSelected = frmOpenDatabase.dbType.Jet
                                                   ' Reopening the first file by its full path must
                                                   ' give back exactly the original connection string.
                                                   dlg.JetFileName = Path.Combine(folder, "audit.mdb")
                                                   dlg.btnOpen.PerformClick()
                                               End Sub)
                    Assert.Equal(first, AuditConsole.UserSettings.DataBaseConnection)
                End Sub)
        Finally
            ' The variable is reset even when an assertion fails, so later tests do not create
            ' catalogs in this folder.
            Environment.SetEnvironmentVariable("AUDIT_SQLSERVER_DIR", Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub AnOlderDatabaseIsUpgradedOnOpenAndFromTheToolsMenu()
        Dim connection As String = TestDatabase.NewJetDatabase()
        Dim file As String = Path.Combine(AuditConsole.UserSettings.UserBase, "audit.mdb")
        WithMainWindow(
            Sub(main)
                ' Version 7.0.8 counts as older than current, so opening the database brings up
                ' the upgrade advisor.
                SetVersion(connection, 8)
                ' The outer Answer fills in the open dialog. The inner one, around the click,
                ' presses Upgrade once the advisor appears after Open.
                Answer(Of frmOpenDatabase)(Sub()
                                               Answer(Of frmUpgradeDatabaseAdvisor)(Sub() Click(main, "ID_Open"), Sub(advisor) advisor.ubtnUpgrade.PerformClick())
                                           End Sub,
                                           Sub(dlg)
                                               dlg.JetFileName = file
                                               dlg.btnOpen.PerformClick()
                                           End Sub)
                Assert.Equal("UpToDate", Utils.GetUpgradeFile(Utils.GetDBVersion(connection)))
                ' The main window is still shown after the upgrade.
                Assert.True(main.Visible)

                ' Revision 5 is then upgraded through the Tools menu instead of on open.
                SetVersion(connection, 5)
                Click(main, "ID_UpgradeV7Database")
                Assert.Equal("UpToDate", Utils.GetUpgradeFile(Utils.GetDBVersion(connection)))
            End Sub)
    End Sub

    <Fact>
    Public Sub CompactFromTheToolsMenuRestartsTheConsoleOnTheCompactedDatabase()
        Dim connection As String = TestDatabase.NewJetDatabase()
        Dim file As String = Path.Combine(AuditConsole.UserSettings.UserBase, "audit.mdb")
        Dim db As New DBAccess
        db.ConnectionString = connection
        ' This row shows whether data survived the compaction and restart.
        db.ExecuteNonQuery("INSERT INTO Asset (AssetID, AssetType) VALUES ('KEEP', 'Win32')")
        db.Shutdown()
        AuditConsole.UserSettings.FirstTimeAppRun = False
        AuditConsole.UserSettings.SelfAuditNetworkScan = False

        ' As the console's start runs it: the first main window asks for compaction and closes,
        ' the compaction runs under its progress dialog, and a second main window opens.
        Dim mains As New List(Of frmMain)
        Dim running As Boolean = True
        ' The first main window gets the compact command, and the second is closed so that
        ' RunMainForm returns. After 90 s, any form still open is closed.
        Dim watcher As New Thread(Sub()
                                      Dim until As Date = Date.Now.AddSeconds(90)
                                      While running
                                          For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                              Dim m As frmMain = TryCast(f, frmMain)
                                              If m IsNot Nothing AndAlso m.Visible AndAlso Not mains.Contains(m) Then
                                                  mains.Add(m)
                                                  ' The watcher waits 4 s so the new window's start-up
                                                  ' can finish before it acts.
                                                  Thread.Sleep(4000)
                                                  If mains.Count = 1 Then
                                                      ' The menu item is found and clicked inside
                                                      ' BeginInvoke, on the window's own thread.
                                                      m.BeginInvoke(Sub() MainWindowTests.MenuItem(m, "ID_CompactAndRepairJetDatabase").PerformClick())
                                                  Else
                                                      m.BeginInvoke(Sub() m.Close())
                                                  End If
                                              ElseIf Date.Now > until Then
                                                  ' A hung step ends the test, not the run.
                                                  f.BeginInvoke(Sub() f.Close())
                                              End If
                                          Next
                                          Thread.Sleep(200)
                                      End While
                                  End Sub)
        watcher.IsBackground = True
        watcher.Start()
        Try
            Dialogs.CloseEach(Of frmShowMessage)(
                Sub()
                    Dialogs.CloseEach(Of frmAbout)(
                        Sub()
                            Dialogs.CloseEach(Of frmCompactAndRepairJet)(
                                Sub() GetType(frmMain).Assembly.GetType("AuditConsole.Utils").GetMethod("RunMainForm", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, New Object() {Nothing, False}))
                        End Sub)
                End Sub)
        Finally
            running = False
            watcher.Join()
        End Try

        ' Exactly two main windows must appear: the one that asks for compaction and the one that
        ' opens on the compacted file.
        Assert.Equal(2, mains.Count)
        ' The file as it was before compaction is kept beside it with "_OLD" appended.
        Assert.True(IO.File.Exists(file & "_OLD"))
        Assert.Equal("UpToDate", Utils.GetUpgradeFile(Utils.GetDBVersion(connection)))
        db = New DBAccess
        db.ConnectionString = connection
        Assert.Equal("1", db.ExecuteScalar("SELECT COUNT(*) FROM Asset WHERE AssetID = 'KEEP'"))
        db.Shutdown()

        ' Compacting a file that does not exist returns False.
        Assert.False(Utils.CompactJetDataBase(Path.Combine(AuditConsole.UserSettings.UserBase, "missing.mdb"), file & "_X"))
    End Sub

    <Fact>
    Public Sub AV6DatabaseIsImportedWithItsAssetsPackagesAndLicences()
        Dim destination As String = TestDatabase.NewJetDatabase()
        Dim v6 As String = Path.Combine(AuditConsole.UserSettings.UserBase, "v6.mdb")
        Dim v6Connection As String = MakeV6Database(v6)

        ' The demo's asset limit, as the console sets it at its start.
        Dialogs.CloseEach(Of frmShowMessage)(Sub() Utils.SetLicenceDetails())

        ' As Tools > Database tools > Import galnoFen v6 database runs it.
        Dim status As New frmImportgalnoFenDataStatus()
        Dim db1 As New DBAccess
        db1.ConnectionString = destination
        status.dest_db = db1
        status.SourceConnectionString = v6Connection
        Dim result As DialogResult
        ' CloseEach returns how many message boxes it closed, and 0 means the import showed none.
        Assert.Equal(0, Dialogs.CloseEach(Of frmShowMessage)(Sub() result = status.ShowDialog()))
        Assert.Equal(DialogResult.OK, result)
        db1.Shutdown()

        Dim db As New DBAccess
        db.ConnectionString = destination
        Assert.Equal("Win32", db.ExecuteScalar("SELECT AssetType FROM Asset WHERE AssetID = 'OLDPC01'"))
        ' Package names are stored in their EnDeCrypt form, so the lookup encrypts "Writer" the
        ' same way.
        Assert.Equal("Contoso", db.ExecuteScalar("SELECT Company FROM SWPackage WHERE CryPackage = '" & Utils.EnDeCrypt("Writer") & "'"))
        ' The v6 licence limit of 10 becomes NumLicenses, keyed by its serial number.
        Assert.Equal("10", db.ExecuteScalar("SELECT NumLicenses FROM LicenseMapper WHERE LicenseSerialNum = 'SN-1'"))
        Assert.Equal("File_match", db.ExecuteScalar("SELECT MapperType FROM LicenseMapperDetails"))
        db.Shutdown()
        ' The upgrade log file records "Complete" for the import.
        Assert.Contains("Complete", File.ReadAllText(Path.Combine(AuditConsole.UserSettings.UserBase, AuditConsole.UserSettings.Upgrade_LogFileName)))
    End Sub

    <Fact>
    Public Sub AccessIsFoundThroughTheFileAssociationAndOpensTheDatabase()
        Dim connection As String = TestDatabase.NewJetDatabase()
        Dim file As String = Path.Combine(AuditConsole.UserSettings.UserBase, "audit.mdb")
        Dim desktop As String = Path.Combine(AuditConsole.UserSettings.UserBase, "xdg")
        ' This is the path of the msaccess script that the desktop entry launches.
        Dim standIn As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/Access/msaccess"))
        Directory.CreateDirectory(Path.Combine(desktop, "applications"))
        ' The entry links the application/msaccess type to the script. %f stands for the file in
        ' the Exec line.
        IO.File.WriteAllText(Path.Combine(desktop, "applications/msaccess.desktop"),
                             "[Desktop Entry]" & vbLf & "Type=Application" & vbLf & "Exec=" & standIn & " %f" & vbLf & "MimeType=application/msaccess;" & vbLf)
        ' Old values are saved in the same order as the names used in Finally, with Nothing for an
        ' unset variable.
        Dim saved As String() = {"XDG_DATA_HOME", "XDG_DATA_DIRS", "XDG_CONFIG_HOME", "XDG_STATE_HOME"}.Select(Function(v) Environment.GetEnvironmentVariable(v)).ToArray()
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", desktop)
        ' XDG_DATA_DIRS points at a folder that is never created, so only this test's entry can
        ' answer the lookup.
        Environment.SetEnvironmentVariable("XDG_DATA_DIRS", Path.Combine(desktop, "none"))
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", desktop)
        Environment.SetEnvironmentVariable("XDG_STATE_HOME", desktop)
        Try
            ' The lookup returns the executable without the %f argument.
            Assert.Equal(standIn, API.FindAssociatedApplication(file))
            ' A missing file and a file of another type both give "".
            Assert.Equal("", API.FindAssociatedApplication(Path.Combine(desktop, "missing.mdb")))
            Assert.Equal("", API.FindAssociatedApplication(Path.Combine(desktop, "applications/msaccess.desktop")))

            WithMainWindow(Sub(main)
                               Dim item As ToolStripItem = MainWindowTests.MenuItem(main, "ID_MSAccess")
                               ' The menu entry must be available while the association exists.
                               Assert.True(item.Available)
                               item.PerformClick()
                               Dim log As String = Path.Combine(desktop, "msaccess-standin.log")
                               Dim until As Date = Date.Now.AddSeconds(10)
                               ' The test polls for up to 10 s, pumping messages, for the log the
                               ' script writes.
                               While Not IO.File.Exists(log) AndAlso Date.Now < until
                                   MainWindowTests.Pump(100)
                               End While
                               ' The script was given the path of the open database.
                               Assert.Equal(file, IO.File.ReadAllText(log).Trim())
                           End Sub)
        Finally
            For i As Integer = 0 To saved.Length - 1
                ' Each variable is restored, or removed if it was unset.
                Environment.SetEnvironmentVariable({"XDG_DATA_HOME", "XDG_DATA_DIRS", "XDG_CONFIG_HOME", "XDG_STATE_HOME"}(i), saved(i))
            Next
        End Try
    End Sub

    <Fact>
    Public Sub JetUtilsMakesLinksAndCompactsFilesAndReturnsItsExitCodes()
        ' LoadSettings returns the settings folder, which holds the files below.
        Dim folder As String = TestDatabase.LoadSettings()
        Dim master As String = Path.Combine(folder, "master.mdb")
        Dim linked As String = Path.Combine(folder, "linked.mdb")
        Dim compacted As String = Path.Combine(folder, "compacted.mdb")

        ' 255 is the exit code this test treats as success. The third argument is True for master
        ' and False for linked.
        Assert.Equal(255, JetUtils("CreateJetDBFile," & master & ",True"))
        Assert.Equal(255, JetUtils("CreateJetDBFile," & linked & ",False"))
        Assert.True(File.Exists(master) AndAlso File.Exists(linked))
        Dim db As New DBAccess
        db.ConnectionString = "Provider='Microsoft.Jet.OLEDB.4.0';Data Source='" & linked & "';User ID=Admin;Password=;"
        db.ExecuteNonQuery("CREATE TABLE Shared ([Name] TEXT(50))")
        db.ExecuteNonQuery("INSERT INTO Shared ([Name]) VALUES ('linked row')")
        db.Shutdown()

        ' After relinking, master reads the Shared table whose rows live in linked.
        Assert.Equal(255, JetUtils("ReMakeJetDBLinks," & master & "," & linked))
        db = New DBAccess
        db.ConnectionString = "Provider='Microsoft.Jet.OLEDB.4.0';Data Source='" & master & "';User ID=Admin;Password=;"
        Assert.Equal("linked row", db.ExecuteScalar("SELECT [Name] FROM Shared"))
        db.Shutdown()

        ' The compacted copy keeps linked's table and row.
        Assert.Equal(255, JetUtils("CompactJetDataBase," & linked & "," & compacted))
        db = New DBAccess
        db.ConnectionString = "Provider='Microsoft.Jet.OLEDB.4.0';Data Source='" & compacted & "';User ID=Admin;Password=;"
        Assert.Equal("linked row", db.ExecuteScalar("SELECT [Name] FROM Shared"))
        db.Shutdown()

        ' A missing third argument gives 101, and creating a file that already exists gives 0.
        Assert.Equal(101, JetUtils("CreateJetDBFile," & master))
        Assert.Equal(0, JetUtils("CreateJetDBFile," & master & ",False"))
        ' A command it does not know is a failure, not the success code.
        Assert.Equal(100, JetUtils("CompactDataBase," & linked & "," & compacted))
    End Sub

    ' ---- helpers ----

    ''' <summary>A new database made by the console, opened through a DBAccess of its own.</summary>
    Private Shared Function OpenNewDatabase() As DBAccess
        Dim db As New DBAccess
        ' The caller owns the returned DBAccess and must Shutdown it.
        db.ConnectionString = TestDatabase.NewJetDatabase()
        Return db
    End Function

    Private Shared Sub SetVersion(ByVal connection As String, ByVal revision As Integer)
        Dim db As New DBAccess
        db.ConnectionString = connection
        ' Every version row becomes 7.0.revision. The tests use 8 and 5 as versions older than
        ' current.
        db.ExecuteNonQuery("UPDATE ctlDBVersion SET Major = 7, Minor = 0, Revision = " & revision)
        db.Shutdown()
    End Sub

    ''' <summary>A v6 database as the import reads it: version, dictionary, licences, one asset and its tables.</summary>
    Private Shared Function MakeV6Database(ByVal file As String) As String
        Dim noJet As Boolean
        ' The noJet output is not checked. Only the return value is asserted.
        Assert.True(Utils.CreateJetDBFile(file, True, noJet))
        Dim connection As String = "Provider='Microsoft.Jet.OLEDB.4.0';Data Source='" & file & "';User ID=Admin;Password=;"
        Dim db As New DBAccess
        db.ConnectionString = connection
        For Each sql As String In New String() {
            "CREATE TABLE ctlDBVersion (Major SMALLINT, Minor SMALLINT, Revision SMALLINT)",
            "INSERT INTO ctlDBVersion VALUES (6, 3, 4)",
            "CREATE TABLE SWPackage (AID INTEGER, Company TEXT(255), CryPackage TEXT(255), MajorVersion TEXT(50), MinorVersion TEXT(50), Protected SMALLINT)",
            "INSERT INTO SWPackage VALUES (5, 'Contoso', '" & Utils.EnDeCrypt("Writer") & "', '2', '1', 0)",
            "CREATE TABLE SWSignatureData (AID INTEGER, FileName TEXT(255), Magic INTEGER, [Size] INTEGER, Identifying SMALLINT, ManResolveFlag SMALLINT)",
            "INSERT INTO SWSignatureData VALUES (5, 'writer.exe', 1234, 56789, 1, 1)",
            "CREATE TABLE SWPacLicences (AID INTEGER, SWPacLicenceSerialNumber TEXT(100), SWPacLicenceType TEXT(50), SWPacLicenceLimit INTEGER, SWPacLicencee TEXT(100), SWPacComments TEXT(255), SWPacInfo1 TEXT(100), SWPacInfo2 TEXT(100), SWPacInfo3 TEXT(100))",
            "INSERT INTO SWPacLicences VALUES (5, 'SN-1', 'Site', 10, 'Fabrikam', 'old licence', 'a', 'b', 'c')",
            "CREATE TABLE Asset (AID INTEGER, AssetID TEXT(255), AssetType TEXT(50))",
            "INSERT INTO Asset VALUES (1, 'OLDPC01', 'Win32')",
            "CREATE TABLE ctlAssetTableMap (TableAlias TEXT(100), AssetType TEXT(50), TableName TEXT(100))",
            "INSERT INTO ctlAssetTableMap VALUES ('Administration', 'Common', 'Admin')",
            "INSERT INTO ctlAssetTableMap VALUES ('Computer system', 'Win32', 'Win32_ComputerSystem')",
            "CREATE TABLE Admin (AID INTEGER, AssetID TEXT(255), AuditDateTime DATETIME, PrimaryLogin TEXT(100))",
            "INSERT INTO Admin VALUES (1, 'OLDPC01', #2006/05/04 03:02:01#, 'jsmith')",
            "CREATE TABLE Win32_ComputerSystem (AID INTEGER, PC_Name TEXT(255), PC_Manufacturer TEXT(255))",
            "INSERT INTO Win32_ComputerSystem VALUES (1, 'OLDPC01', 'Contoso')"}
            ' ExecuteNonQuery gives "" after a failing statement, so non-empty text means the
            ' statement ran.
            Assert.NotEqual("", db.ExecuteNonQuery(sql))
        Next
        ' The software and security tables the export reads for every asset, empty here.
        For Each table As String In New String() {"Win32FilesFound", "Win32_RegisteredPackage", "Win32_AntispywareProduct", "Win32_AntivirusProduct", "Win32_FirewallProduct", "Win32_WindowsAutoUpdate", "Win32_WindowsFirewall"}
            ' These results are not checked, since each table only has to exist.
            db.ExecuteNonQuery("CREATE TABLE " & table & " (AID INTEGER)")
        Next
        db.Shutdown()
        Return connection
    End Function

    ''' <summary>Shows the console's main window on the settings' database, past its start-up messages, runs the action and closes it.</summary>
    Private Shared Sub WithMainWindow(ByVal action As Action(Of frmMain))
        ' These options are set before the window is created, as WithMainWindow in AuditTests
        ' does.
        AuditConsole.UserSettings.FirstTimeAppRun = False
        AuditConsole.UserSettings.SelfAuditNetworkScan = False
        Dim main As New frmMain
        Dialogs.CloseEach(Of frmShowMessage)(
            Sub()
                Dialogs.CloseEach(Of frmAbout)(Sub()
                                                   main.Show()
                                                   Try
                                                       MainWindowTests.Pump(4000)
                                                       action(main)
                                                   Finally
                                                       ' Some actions close the main window themselves, so
                                                       ' it is closed here only if still shown. The 500 ms
                                                       ' pump lets the close finish.
                                                       If main.Visible Then main.Close()
                                                       MainWindowTests.Pump(500)
                                                   End Try
                                               End Sub)
            End Sub)
    End Sub

    ''' <summary>Clicks the main window's menu entry and lets its work run.</summary>
    Private Shared Sub Click(ByVal main As frmMain, ByVal key As String)
        MainWindowTests.MenuItem(main, key).PerformClick()
        ' Two seconds of pumping let the command's work and any dialog it opens run before the
        ' next step.
        MainWindowTests.Pump(2000)
    End Sub

    ''' <summary>Answers the first form of type T opened during the action on its own thread, as a user filling it in.</summary>
    Private Shared Sub Answer(Of T As Form)(ByVal action As Action, ByVal respond As Action(Of T))
        ' 0 waiting, 1 sent, 2 answered. The answer goes once the dialog takes input (its modal loop
        ' has begun, as a user's click would); a dialog still up and enabled seconds later, its click
        ' lost, is answered again.
        Dim answered As Integer = 0
        Dim sentAt As Date = Date.MinValue
        Dim running As Boolean = True
        Dim watcher As New Thread(Sub()
                                      While running
                                          For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                              ' A form qualifies when nothing has been sent yet,
                                              ' or when it was answered over 5 s ago and is still
                                              ' shown and enabled. A dialog covered by another
                                              ' modal one is disabled and is skipped.
                                              If TypeOf f Is T AndAlso f.Visible AndAlso f.Enabled AndAlso (answered = 0 OrElse (answered = 2 AndAlso Date.Now > sentAt.AddSeconds(5))) Then
                                                  ' Setting 1 before posting stops the next 50 ms pass
                                                  ' from posting a second answer.
                                                  answered = 1
                                                  f.BeginInvoke(Sub()
                                                                    ' This is checked again on the UI thread. If the
                                                                    ' form has since been hidden or disabled, the state
                                                                    ' goes back to 0 so a later pass retries.
                                                                    If f.Visible AndAlso f.Enabled Then
                                                                        answered = 2
                                                                        sentAt = Date.Now
                                                                        respond(DirectCast(f, T))
                                                                    Else
                                                                        answered = 0
                                                                    End If
                                                                End Sub)
                                                  ' Only one form is handled per pass.
                                                  Exit For
                                              End If
                                          Next
                                          Thread.Sleep(50)
                                      End While
                                  End Sub)
        watcher.IsBackground = True
        watcher.Start()
        Try
            action()
        Finally
            running = False
            watcher.Join()
        End Try
        ' The state must be 2, showing the answer ran at least once during the action.
        Assert.Equal(2, answered)
    End Sub

    ''' <summary>Runs JetUtils from the console's folder as the README says, and returns its exit code.</summary>
    Private Shared Function JetUtils(ByVal arguments As String) As Integer
        Dim start As New Diagnostics.ProcessStartInfo("mono", "JetUtils.exe " & arguments)
        ' JetUtils.exe is taken from the test's own output folder.
        start.WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory
        start.UseShellExecute = False
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p As Diagnostics.Process = Diagnostics.Process.Start(start)
            ' The run must end within 60 s before its exit code is read.
            Assert.True(p.WaitForExit(60000))
            Return p.ExitCode
        End Using
    End Function
End Class
