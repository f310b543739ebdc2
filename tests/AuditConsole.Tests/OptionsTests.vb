' Drives the console's options, change-tracking, history-clearing, licence, About and Exit dialogs
' the way a user would, then checks what they leave in the settings, the Jet database and the
' trace listeners. Answer polls Application.OpenForms from a background thread and queues each
' reply onto the form's own thread with BeginInvoke. ShowAndAnswer instead replies from a dialog's
' Shown event. StartMain and Click reuse MainWindowTests' pump and menu lookup. Tests that rewrite
' the settings file run inside KeepingSettingsFile, which restores the file, reloads the settings
' and turns tracing off, so the next test starts from the same state.
Imports System.Threading
Imports System.Windows.Forms

' Options, change tracking, clearing change and import history, the licence update, About and Exit.
Public Class OptionsTests

    ''' <summary>Does what a user does in each form of type T that opens during action, once per form, on its own thread.</summary>
    Friend Shared Function Answer(Of T As Form)(ByVal action As Action, ByVal respond As Action(Of T)) As Integer
        ' Forms already given a reply are kept here, so a dialog that stays visible over several
        ' polls is answered only once; the count returned is how many forms of type T were
        ' answered.
        Dim answered As New List(Of Form)
        Dim running As Boolean = True
        ' The watcher polls every 50 ms and snapshots OpenForms with ToArray, because the
        ' collection changes as dialogs open and close on the UI thread.
        Dim watcher As New Thread(Sub()
                                      While running
                                          For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                              If TypeOf f Is T AndAlso f.Visible AndAlso Not answered.Contains(f) Then
                                                  answered.Add(f)
                                                  ' respond must touch the form on its own thread;
                                                  ' BeginInvoke queues it there without blocking the
                                                  ' watcher, and it runs when the modal loop inside
                                                  ' action next pumps messages.
                                                  f.BeginInvoke(Sub()
                                                                        respond(DirectCast(f, T))
                                                                End Sub)
                                              End If
                                          Next
                                          Thread.Sleep(50)
                                      End While
                                  End Sub)
        ' As a background thread it cannot keep the test process alive.
        watcher.IsBackground = True
        watcher.Start()
        Try
            action()
        Finally
            ' Clearing the flag ends the loop after at most one more poll, and Join waits for
            ' that, so no form is added to answered after the count is taken.
            running = False
            watcher.Join()
        End Try
        Return answered.Count
    End Function

    ''' <summary>Shows the dialog and, once it has loaded and shows, does what a user does in it.</summary>
    Private Shared Sub ShowAndAnswer(Of T As Form)(ByVal dialog As T, ByVal respond As Action(Of T))
        ' BeginInvoke defers respond until Shown has returned, so the reply runs inside
        ' ShowDialog's modal loop on a loaded form; a button that sets DialogResult then ends
        ' ShowDialog.
        AddHandler dialog.Shown, Sub() dialog.BeginInvoke(Sub() respond(dialog))
        dialog.ShowDialog()
    End Sub

    ''' <summary>The settings file is rewritten by the code under test; it is put back afterwards.</summary>
    Private Shared Sub KeepingSettingsFile(ByVal action As Action)
        ' The file is read before action, so anything the code under test saves is discarded;
        ' reloading afterwards brings the in-memory settings back in line with the restored file,
        ' and tracing, which these tests turn on, is switched off.
        Dim config As String = CR.CR.GetConfigFile()
        Dim original As String = File.ReadAllText(config)
        Try
            action()
        Finally
            File.WriteAllText(config, original)
            AuditConsole.UserSettings.LoadUserSettings()
            AuditConsole.Utils.TraceLevelChange(TraceLevel.Off)
        End Try
    End Sub

    ''' <summary>
    ''' Each query opens its own DBAccess and shuts it even when ExecuteScalar throws; results come
    ''' back as strings, so a count is compared as "1".
    ''' </summary>
    Private Shared Function Query(ByVal sql As String) As String
        Dim db As New AuditConsole.DBAccess
        db.ConnectionString = AuditConsole.UserSettings.DataBaseConnection
        Try
            Return db.ExecuteScalar(sql)
        Finally
            db.Shutdown()
        End Try
    End Function

    ''' <summary>The main window as the console starts it, its start-up messages answered.</summary>
    Private Shared Function StartMain() As AuditConsole.frmMain
        ' First-run handling and the network self-audit are turned off for start-up; position and
        ' size come from the settings as at a real start, which the Exit test relies on to see the
        ' restored width.
        AuditConsole.UserSettings.FirstTimeAppRun = False
        AuditConsole.UserSettings.SelfAuditNetworkScan = False
        AuditConsole.UserSettings.SelectedAssetTreeTag = ""   ' no node's dialog of an earlier run
        Dim main As New AuditConsole.frmMain
        main.Left = AuditConsole.UserSettings.Console_XPos
        main.Top = AuditConsole.UserSettings.Console_YPos
        main.Height = AuditConsole.UserSettings.Console_Height
        main.Width = AuditConsole.UserSettings.Console_Width
        ' Any message window raised during start-up is closed while the window is shown and pumped
        ' past its About.
        Dialogs.CloseEach(Of AuditConsole.frmShowMessage)(Sub() MainWindowTests.ShowPastTheAbout(main))
        Return main
    End Function

    ''' <summary>
    ''' Each click is followed by 1.5 s of pumping, so the command and any dialog it opens run
    ''' before the next step; message windows it shows are closed.
    ''' </summary>
    Private Shared Sub Click(ByVal main As AuditConsole.frmMain, ByVal key As String)
        Dialogs.CloseEach(Of AuditConsole.frmShowMessage)(Sub()
                                                              MainWindowTests.MenuItem(main, key).PerformClick()
                                                              MainWindowTests.Pump(1500)
                                                          End Sub)
    End Sub

    <Fact>
    Public Sub OptionsChosenAreSavedAndInForceAtTheNextStart()
        KeepingSettingsFile(
            Sub()
                ' The log goes into the folder LoadSettings returns, so its creation can be
                ' checked.
                Dim logFile As String = Path.Combine(TestDatabase.LoadSettings(), "trace.log")
                Dim options As New AuditConsole.frmOptions
                ShowAndAnswer(options,
                    Sub(f)
                        f.ColorGrid.Rows(2).Activate()   ' the scheme chosen
                        ' The index is taken from the TraceLevel value, so Info (3) picks the
                        ' fourth entry; the test relies on the list following the enum's order.
                        f.lstTraceLevel.SelectedIndex = TraceLevel.Info
                        f.txtLogFileName.Text = logFile
                        f.chkKeepAutoImportLog.Checked = False
                        f.chkUpdatePrimaryUserLogin.Checked = True
                        f.btnOK.PerformClick()
                    End Sub)
                Assert.Equal(DialogResult.OK, options.DialogResult)
                ' Logging, off till now, starts at once on the new file.
                Assert.True(File.Exists(logFile))
                ' Saving writes the chosen values to the settings file, which KeepingSettingsFile
                ' puts back afterwards.
                Assert.True(AuditConsole.UserSettings.SaveUserSettings())

                ' The next start reads the file again and starts the log at the chosen level.
                AuditConsole.Utils.TraceLevelChange(TraceLevel.Off)
                ' Tracing and the scheme are reset first, so the asserts below pass only if the
                ' values come back from the file.
                AuditConsole.UserSettings.Option_ActiveColorScheme = 0
                Assert.True(AuditConsole.UserSettings.LoadUserSettings())

                Assert.Equal(2S, AuditConsole.UserSettings.Option_ActiveColorScheme)
                Assert.Equal(TraceLevel.Info, AuditConsole.UserSettings.TraceLevel)
                Assert.False(AuditConsole.UserSettings.AutoLoad_KeepImportLog)
                Assert.True(AuditConsole.UserSettings.Option_UpdatePrimaryLogin)
                ' Single fails if loading added a second listener instead of keeping one.
                Dim listener = Trace.Listeners.OfType(Of AuditConsole.LogMsgTraceListener).Single()
                Assert.Equal(TraceLevel.Info, listener.TraceLevel)
                Assert.True(File.Exists(logFile))
            End Sub)
    End Sub

    ' An agent's audit of one machine, as an .inv file.
    Private Shared Function WriteInv(ByVal folder As String, ByVal model As String) As String
        ' The model is both part of the file name and the PC_Model value, so two calls give two
        ' files for the same asset with different models.
        Dim name As String = Path.Combine(folder, "PC01" & model)
        File.WriteAllText(name & ".xml", "<?xml version=""1.0"" ?><galnoFen><Source>RemoteAudit</Source><AuditMachine><HardwareAudit>" &
            "<Admin><AssetID>WORKGROUP\PC01</AssetID><AssetType>Win32</AssetType><AuditDateTime>3 Feb 2025 10:20:30</AuditDateTime><NetworkAudit>1</NetworkAudit></Admin>" &
            "<Win32_ComputerSystem><PC_Name>PC01</PC_Name><PC_Model>" & model & "</PC_Model></Win32_ComputerSystem>" &
            "</HardwareAudit><SoftwareAudit></SoftwareAudit></AuditMachine></galnoFen>")
        ' Compress writes the .inv beside the .xml, which is left in the folder.
        Assert.True(New LZW.Codec().Compress(name & ".xml", name & ".inv"))
        Return name & ".inv"
    End Function

    ''' <summary>
    ''' LoadINVFile runs inside a transaction that is committed; an empty Result means the loader
    ''' reported no error.
    ''' </summary>
    Private Shared Sub Import(ByVal inv As String)
        Dim db As New AuditConsole.DBAccess
        db.ConnectionString = AuditConsole.UserSettings.DataBaseConnection
        Dim loader As New AuditConsole.LoadAsset(Nothing, inv, db, IntPtr.Zero)
        db.BeginTransaction()
        loader.LoadINVFile()
        db.Commit()
        db.Shutdown()
        Assert.Equal("", loader.Result)
    End Sub

    <Fact>
    Public Sub FieldChosenForTrackingRecordsItsChangeOnTheNextImport()
        TestDatabase.NewJetDatabase()
        Dim db As New AuditConsole.DBAccess
        db.ConnectionString = AuditConsole.UserSettings.DataBaseConnection
        Dim changes As New AuditConsole.frmChanges
        changes.db = db
        ShowAndAnswer(changes,
            Sub(f)
                ' The tree is searched three levels down for the node whose Tag names the PC_Model
                ' column of Win32_ComputerSystem; First throws if no such node exists.
                Dim field = f.UltraTree1.Nodes.All.Cast(Of Infragistics.Win.UltraWinTree.UltraTreeNode)().
                    SelectMany(Function(n) n.Nodes.All.Cast(Of Infragistics.Win.UltraWinTree.UltraTreeNode)()).
                    SelectMany(Function(n) n.Nodes.All.Cast(Of Infragistics.Win.UltraWinTree.UltraTreeNode)()).
                    First(Function(n) CStr(n.Tag).StartsWith("Win32_ComputerSystem.[PC_Model]."))
                f.UltraTree1.ActiveNode = field
                field.Selected = True
                ' btnAdd puts the node in the grid, and the description is typed into the cell it
                ' leaves active.
                f.btnAdd.PerformClick()
                f.UltraGrid1.ActiveCell.Value = "Model changed"
                f.btnOK.PerformClick()
            End Sub)
        db.Shutdown()
        ' The tracked field must be stored in ctlUpdates before any import can record a change for
        ' it.
        Assert.Equal("1", Query("SELECT COUNT(*) FROM ctlUpdates WHERE TableName = 'Win32_ComputerSystem' AND ColumnName = 'PC_Model' AND Description = 'Model changed'"))

        ' The database path is taken as the part at index 3 after splitting the connection string
        ' on single quotes; for "a'b'c'd'e" that is "d". The .inv files are written in its folder.
        Dim folder As String = Path.GetDirectoryName(AuditConsole.UserSettings.DataBaseConnection.Split("'"c)(3))
        ' The licence details are set as at start-up before any asset is loaded; any message this
        ' shows is closed.
        Dialogs.CloseEach(Of AuditConsole.frmShowMessage)(Sub() AuditConsole.Utils.SetLicenceDetails())   ' the demo's limit, as at the start
        ' The first import creates the asset with OldModel; the second, for the same asset with
        ' NewModel, is what records the row in Changes.
        Import(WriteInv(folder, "OldModel"))
        Import(WriteInv(folder, "NewModel"))

        Dim change As String = " FROM Changes WHERE ColumnName = 'PC_Model' AND Description = 'Model changed'"
        Assert.Equal("OldModel", Query("SELECT OldValue" & change))
        Assert.Equal("NewModel", Query("SELECT NewValue" & change))
    End Sub

    <Fact>
    Public Sub ClearHistoryDeletesOldChangesOrAllImportsAndKeepsTheChoice()
        KeepingSettingsFile(
            Sub()
                TestDatabase.NewJetDatabase()
                Dim db As New AuditConsole.DBAccess
                db.ConnectionString = AuditConsole.UserSettings.DataBaseConnection
                ' One change and one import are dated 40 days back and one of each 1 day back, so
                ' a 30-day limit removes only the 40-day change.
                For Each days As Integer In {40, 1}
                    Dim at As Date = Date.Now.AddDays(-days)
                    ' Jet date literals need surrounding # signs, escaped in the format string; 2
                    ' Jan 2025 03:04:05 becomes #2025-01-02 03:04:05#.
                    Dim literal As String = at.ToString("\#yyyy-MM-dd HH:mm:ss\#")
                    ' ColumnName carries the age, C40 or C1, so the surviving row can be told
                    ' apart later.
                    db.ExecuteNonQuery("INSERT INTO Changes (AID, TableName, ColumnName, ChangedDate) VALUES (1, 'T', 'C" & days & "', " & literal & ")")
                    db.ExecuteNonQuery("INSERT INTO ImportHistory (ImportFile, ImportDateTime) VALUES ('f" & days & "', " & literal & ")")
                Next
                db.Shutdown()
                Dim main As AuditConsole.frmMain = StartMain()

                ' Change history is cleared with a 30-day limit and import history cleared fully;
                ' the choices made are checked in the settings at the end.
                Answer(Of AuditConsole.frmClearEntries)(Sub() Click(main, "ID_ClearChangeHistory"),
                    Sub(f)
                        f.ClearAll = False
                        f.NumDays = 30
                        f.btnClear.PerformClick()
                    End Sub)
                Answer(Of AuditConsole.frmClearEntries)(Sub() Click(main, "ID_ClearImportHistory"),
                    Sub(f)
                        f.ClearAll = True
                        f.btnClear.PerformClick()
                    End Sub)
                main.Close()

                ' Only C1 should remain, which ExecuteScalar returns as the single value.
                Assert.Equal("C1", Query("SELECT ColumnName FROM Changes"))
                Assert.Equal("0", Query("SELECT COUNT(*) FROM ImportHistory"))
                Assert.False(AuditConsole.UserSettings.Changes_ClearAll)
                Assert.Equal(30, AuditConsole.UserSettings.Changes_ClearNumDays)
                Assert.True(AuditConsole.UserSettings.Import_ClearAll)
            End Sub)
    End Sub

    <Fact>
    Public Sub UpdateLicenceSaysTheLicenceIsRefusedOrMissingAndSavesNothing()
        TestDatabase.LoadSettings()
        Dim before As String = AuditConsole.UserSettings.Licence
        Dim licenceFile As String = Path.Combine(AuditConsole.UserSettings.UserBase, "licence.txt")
        ' The file exists but its content is refused, giving the first message; the ".missing"
        ' path gives the second.
        File.WriteAllText(licenceFile, "ABCDEFGHIJKLMNOP")
        Dim messages As New List(Of String)
        Dim licence As New AuditConsole.frmLicence
        ' Answer is used here rather than CloseEach so each message's text is recorded before OK
        ' is pressed.
        Answer(Of AuditConsole.frmShowMessage)(
            Sub()
                ShowAndAnswer(licence,
                    Sub(f)
                        f.txtLicencePath.Text = licenceFile
                        f.btnUpdate.PerformClick()
                        f.txtLicencePath.Text = licenceFile & ".missing"
                        f.btnUpdate.PerformClick()
                        f.btnClose.PerformClick()
                    End Sub)
            End Sub,
            Sub(m)
                messages.Add(m.lblMessage.Text)
                m.btnOK.PerformClick()
            End Sub)

        ' Close leaves Cancel, and the stored licence must equal the value read before the test.
        Assert.Equal(DialogResult.Cancel, licence.DialogResult)
        Assert.Equal(2, messages.Count)
        Assert.Equal("Invalid licence code !", messages(0))
        Assert.StartsWith("Unable to locate the entered licence file.", messages(1))
        Assert.Equal(before, AuditConsole.UserSettings.Licence)
    End Sub

    <Fact>
    Public Sub AboutShowsTheVersionsAndItsLinksOpenTheirOwnAddress()
        TestDatabase.NewJetDatabase()
        Dim db As New AuditConsole.DBAccess
        db.ConnectionString = AuditConsole.UserSettings.DataBaseConnection
        Dim about As New AuditConsole.frmAbout
        about.db = db
        Dim links As New List(Of String)
        ' CloseEach returns how many message windows it closed; zero means About raised none while
        ' loading.
        Dim logged As Integer = Dialogs.CloseEach(Of AuditConsole.frmShowMessage)(
            Sub() ShowAndAnswer(about,
                Sub(f)
                    ' Each link is recorded as the text it covers and its LinkData, so the test
                    ' checks each piece of text carries its own target.
                    For Each label As LinkLabel In {f.lnkBuy, f.lnkSupport}
                        For Each link As LinkLabel.Link In label.Links
                            links.Add(label.Text.Substring(link.Start, link.Length) & "=" & CStr(link.LinkData))
                        Next
                    Next
                    f.btnClose.PerformClick()
                End Sub))
        db.Shutdown()

        Assert.Equal(0, logged)
        Assert.Equal("Database 7.1.0", about.lblDatabaseVersion.Text)
        Assert.StartsWith("Console 1.", about.lblConsoleVersion.Text)
        Assert.Equal({"Buy=http://shop.vendor.example/shops/index.asp",
                      "upgrade=http://support.vendor.example/ics/support/default.asp?deptID=1808&task=knowledge&questionID=155",
                      "sales@vendor.example=mailto:sales@vendor.example?subject=Sales",
                      "Support=http://support.vendor.example/ics/support/default.asp?deptID=1808",
                      "support@vendor.example=mailto:support@vendor.example?subject=Support"}, links)
    End Sub

    <Fact>
    Public Sub ExitSavesTheLayoutThatTheNextStartRestores()
        KeepingSettingsFile(
            Sub()
                TestDatabase.NewJetDatabase()
                ' A known starting size, so a restored width of 720 cannot come from the default.
                AuditConsole.UserSettings.Console_Width = 700
                AuditConsole.UserSettings.Console_Height = 500
                Dim main As AuditConsole.frmMain = StartMain()
                ' Closing the first dock pane and widening the window change the layout that Exit
                ' must save.
                main.UltraDockManager1.ControlPanes(0).Closed = True
                main.Width = 720
                Click(main, "ID_Exit")

                Assert.True(main.IsDisposed OrElse Not main.Visible)
                Assert.True(File.Exists(Path.Combine(AuditConsole.UserSettings.UserBase, "DockManager.xml")))
                ' The next start reads the settings file and the layout again.
                AuditConsole.UserSettings.Console_Width = 1
                Assert.True(AuditConsole.UserSettings.LoadUserSettings())
                ' UserBase is pointed at the database's folder, derived as in the tracking test,
                ' before the second start.
                AuditConsole.UserSettings.UserBase = Path.GetDirectoryName(AuditConsole.UserSettings.DataBaseConnection.Split("'"c)(3))
                Assert.Equal(720, AuditConsole.UserSettings.Console_Width)
                Dim again As AuditConsole.frmMain = StartMain()
                Try
                    Assert.Equal(720, again.Width)
                    Assert.True(again.UltraDockManager1.ControlPanes(0).Closed)
                    Assert.False(again.UltraDockManager1.ControlPanes(1).Closed)
                Finally
                    ' Exit runs in Finally, so the second window closes even when an assert fails.
                    Click(again, "ID_Exit")
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub SplashClosedWhileTheMainWindowIsModalEndsItsThread()
        TestDatabase.LoadSettings()
        Dim splash As New AuditConsole.SplashScreenBackgroundWorker
        splash.ShowSplashScreen()
        Dim shown = Function() Application.OpenForms.OfType(Of AuditConsole.frmSplashScreen)().Any()
        Dim until As Date = Date.Now.AddSeconds(20)
        ' Waits up to 20 s for the splash form to appear in OpenForms.
        While Not shown() AndAlso Date.Now < until
            Thread.Sleep(50)
        End While
        Dim main As New Form
        ' The splash is closed from Load, just before the window runs modally; Shown pumps 1.5 s
        ' and then closes the window, ending ShowDialog.
        AddHandler main.Load, Sub() splash.CloseSplashScreen()
        AddHandler main.Shown, Sub()
                                   MainWindowTests.Pump(1500)
                                   main.Close()
                               End Sub
        main.ShowDialog()

        ' Once the modal window has closed, no splash form may remain in OpenForms.
        Assert.False(shown())
    End Sub
End Class
