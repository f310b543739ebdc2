Imports System.Windows.Forms
Imports System.Xml

' The software dictionary on a database with two imported assets: refresh, resolve (from a file
' and over the web), clear, teach, delete, browse and report, through the console's own forms.
Public Class DictionaryTests

    ' Two audits as the console imports them: both assets have WINWORD.EXE, PC02 also NOTEPAD.EXE.
    Private Const cAudits As String =
        "<galnoFen>" &
        "<AuditMachine><HardwareAudit><Admin><AssetID>PC01</AssetID><AssetType>Win32</AssetType></Admin></HardwareAudit>" &
        "<SoftwareAudit>" & cWord & "<Win32_RegisteredPackage><RegisteredName>Word</RegisteredName><Version>11</Version><Creator>Microsoft</Creator></Win32_RegisteredPackage></SoftwareAudit></AuditMachine>" &
        "<AuditMachine><HardwareAudit><Admin><AssetID>PC02</AssetID><AssetType>Win32</AssetType></Admin></HardwareAudit>" &
        "<SoftwareAudit>" & cWord &
        cNotepad & "</SoftwareAudit></AuditMachine>" &
        "</galnoFen>"
    Private Const cNotepad As String =
        "<Win32FilesFound><Win32FilesFoundFileName>NOTEPAD.EXE</Win32FilesFoundFileName><Win32FilesFoundSize>69120</Win32FilesFoundSize><Win32FilesFoundMagic>8802</Win32FilesFoundMagic><Win32FilesFoundFilePath>C:\WINDOWS\NOTEPAD.EXE</Win32FilesFoundFilePath></Win32FilesFound>"
    Private Const cWord As String =
        "<Win32FilesFound><Win32FilesFoundFileName>WINWORD.EXE</Win32FilesFoundFileName><Win32FilesFoundSize>12047064</Win32FilesFoundSize><Win32FilesFoundMagic>1179927</Win32FilesFoundMagic><Win32FilesFoundFilePath>C:\Office\WINWORD.EXE</Win32FilesFoundFilePath></Win32FilesFound>"

    ' A resolve file as the master dictionary returns it: Word, identified by WINWORD.EXE.
    Private Const cWordResolved As String =
        "<MatchedSoftware><Software><Manufacturer>Microsoft Corporation</Manufacturer><Package>Microsoft Office Word</Package>" &
        "<MajorVersion>11</MajorVersion><MinorVersion>0</MinorVersion><Identifying>true</Identifying>" &
        "<FileName>WINWORD.EXE</FileName><FileSize>12047064</FileSize><FileMagic>1179927</FileMagic></Software></MatchedSoftware>"

    <Fact>
    Public Sub RefreshMatchesTheAssetsFilesAgainstTheDictionary()
        Dim db = TwoImportedAssets()
        LoadResolveFile(db, cWordResolved)

        Assert.Equal(DialogResult.OK, Refresh(db))

        Assert.Equal("2", db.ExecuteScalar("SELECT COUNT(*) FROM SWLicenceCounts WHERE SWLicPackage = 'Microsoft Office Word'"))
        Assert.Equal("2", db.ExecuteScalar("SELECT COUNT(*) FROM Win32FilesFound WHERE Win32FilesFoundPAID > 0 AND Win32FilesFoundIdentifying = 1"))
        Assert.Equal("0", db.ExecuteScalar("SELECT Win32FilesFoundPAID FROM Win32FilesFound WHERE Win32FilesFoundFileName = 'NOTEPAD.EXE'"))

        ' Notepad and Calculator resolved, then PC02 audited again with CALC.EXE beside its two known files:
        ' the refresh after that records the one package added and nothing else.
        LoadResolveFile(db, cWordResolved.Replace("</MatchedSoftware>", "").Replace("Office Word", "Notepad").Replace("WINWORD", "NOTEPAD").Replace("12047064", "69120").Replace("1179927", "8802") &
                        cWordResolved.Replace("<MatchedSoftware>", "").Replace("Office Word", "Calculator").Replace("WINWORD", "CALC"))
        Assert.Equal(DialogResult.OK, Refresh(db))
        Dim doc As New XmlDocument
        doc.LoadXml("<galnoFen><AuditMachine><HardwareAudit><Admin><AssetID>PC02</AssetID><AssetType>Win32</AssetType></Admin></HardwareAudit>" &
                    "<SoftwareAudit>" & cWord & cNotepad & cWord.Replace("WINWORD", "CALC") & "</SoftwareAudit></AuditMachine></galnoFen>")
        Dim loader As New AuditConsole.LoadAsset(Nothing, doc, db, IntPtr.Zero)
        loader.LoadFromXMLDoc()
        Assert.Equal(DialogResult.OK, Refresh(db))
        Dim changes As New DataTable
        db.FillDataTable("SELECT Description, ColumnName FROM Changes WHERE TableName = 'Software'", changes)
        Assert.Equal("Software added Microsoft Calculator", String.Join(", ", changes.Rows.Cast(Of DataRow)().Select(Function(r) r(0) & " " & r(1))))
    End Sub

    <Fact>
    Public Sub ResolveFileIsLoadedIntoTheDictionaryAfterItIsCleared()
        Dim db = TwoImportedAssets()
        LoadResolveFile(db, cWordResolved)
        Dim cleared As Boolean
        Dialogs.CloseEach(Of AuditConsole.frmYesNo)(Sub() cleared = AuditConsole.Utils.ClearSoftwareDictionary(db), DialogResult.Yes)
        Assert.True(cleared)
        Assert.Equal("0", db.ExecuteScalar("SELECT COUNT(*) FROM SWSignatureData"))

        LoadResolveFile(db, cWordResolved, twice:=True)

        ' Package and file names are kept in their EnDeCrypt form.
        Assert.Equal(AuditConsole.Utils.EnDeCrypt("Microsoft Office Word"), db.ExecuteScalar("SELECT CryPackage FROM SWPackage WHERE MajorVersion = '11'"))
        Assert.Equal(AuditConsole.Utils.EnDeCrypt("WINWORD.EXE"), db.ExecuteScalar("SELECT FileName FROM SWSignatureData WHERE Identifying = 1"))
    End Sub

    <Fact>
    Public Sub ClearingTheDictionaryTakesAYes()
        Dim db = TwoImportedAssets()
        LoadResolveFile(db, cWordResolved)
        Dim cleared As Boolean = True

        Dialogs.CloseEach(Of AuditConsole.frmYesNo)(Sub() cleared = AuditConsole.Utils.ClearSoftwareDictionary(db), DialogResult.No)
        Assert.False(cleared)
        Assert.Equal("1", db.ExecuteScalar("SELECT COUNT(*) FROM SWPackage"))

        Dialogs.CloseEach(Of AuditConsole.frmYesNo)(Sub() cleared = AuditConsole.Utils.ClearSoftwareDictionary(db), DialogResult.Yes)
        Assert.True(cleared)
        Assert.Equal("0", db.ExecuteScalar("SELECT COUNT(*) FROM SWPackage"))
        Assert.Equal("0", db.ExecuteScalar("SELECT COUNT(*) FROM SWSignatureData"))
    End Sub

    <Fact>
    Public Sub WebResolveSendsTheUnmatchedFilesAndStoresWhatComesBack()
        Dim db = TwoImportedAssets()
        Using server As New ResolverServer()
            Dim resolver As New AuditConsole.frmResolveSoftware
            resolver.db = db
            Try
                ' As Tools > Resolve unmatched software: the resolver starts, its dialog closes itself when done
                ' (started once the dialog shows, so that a quick resolve can't finish before it opens).
                AddHandler resolver.Shown, Sub() resolver.Start()
                Assert.Equal(DialogResult.OK, resolver.ShowDialog())
            Finally
                resolver.Shutdown()
            End Try

            Assert.Equal(2, Directory.GetFiles(Path.Combine(server.Store, "uploads")).Length)
        End Using

        ' The stand-in's master dictionary knows both files; Notepad is known by name only.
        Assert.Equal("1", db.ExecuteScalar("SELECT COUNT(*) FROM SWPackage WHERE CryPackage = '" & AuditConsole.Utils.EnDeCrypt("Microsoft Office Word") & "'"))
        Assert.Equal("1", db.ExecuteScalar("SELECT COUNT(*) FROM SWPackage WHERE CryPackage = '" & AuditConsole.Utils.EnDeCrypt("Windows Notepad") & "'"))
        Assert.Equal(DialogResult.OK, Refresh(db))
        Assert.Equal("3", db.ExecuteScalar("SELECT COUNT(*) FROM SWLicenceCounts"))
    End Sub

    <Fact>
    Public Sub MarkingAFileIdentifyingOrNotChangesItsMatch()
        Dim db = TwoImportedAssets()
        LoadResolveFile(db, cWordResolved)
        Refresh(db)

        ' Edit > Add record > Software dictionary > Identifying: Notepad, as a new package.
        Assert.Equal(DialogResult.OK, Teach(db, True, "NOTEPAD.EXE", Sub(pkg)
                                                                         pkg.cmbManufacture.Text = "Microsoft Corporation"
                                                                         pkg.cmbPackageName.Text = "Windows Notepad"
                                                                         pkg.cmbMajorVersion.Text = "5"
                                                                     End Sub))
        Refresh(db)
        Assert.Equal("Windows Notepad", db.ExecuteScalar("SELECT SWLicPackage FROM SWLicenceCounts WHERE AID = (SELECT AID FROM Asset WHERE AssetID = 'PC02') AND PAID <> (SELECT AID FROM SWPackage WHERE MajorVersion = '11')"))

        ' Non identifying: the file is filed under the fixed package and counts for no asset.
        Dim pc01 As String = db.ExecuteScalar("SELECT AID FROM Asset WHERE AssetID = 'PC01'")
        Dialogs.CloseEach(Of AuditConsole.frmYesNo)(Sub() AuditConsole.Utils.ClearSoftwareDictionary(db), DialogResult.Yes)
        Refresh(db)
        Assert.Equal(DialogResult.OK, Teach(db, False, "WINWORD.EXE", Nothing))
        Refresh(db)
        Assert.Equal("0", db.ExecuteScalar("SELECT COUNT(*) FROM SWLicenceCounts"))
        Assert.Equal("0", db.ExecuteScalar("SELECT Win32FilesFoundIdentifying FROM Win32FilesFound WHERE AID = " & pc01))
        Assert.Equal(db.ExecuteScalar("SELECT AID FROM SWPackage WHERE CryPackage = '" & AuditConsole.Utils.EnDeCrypt("Manual resolved v7 Non-Identifying") & "'"),
                     db.ExecuteScalar("SELECT Win32FilesFoundPAID FROM Win32FilesFound WHERE AID = " & pc01))
    End Sub

    <Fact>
    Public Sub PackageDialogRefusesAnEmptyField()
        Dim db = TwoImportedAssets()
        Using pkg As New AuditConsole.frmAddSoftwareDictionaryRecord
            pkg.db = db
            pkg.Show()
            pkg.cmbManufacture.Text = "Acme"
            pkg.cmbPackageName.Text = "Tool"
            Assert.False(pkg.btnOK.Enabled)
            pkg.cmbMajorVersion.Text = "1"
            Assert.True(pkg.btnOK.Enabled)
            pkg.cmbMajorVersion.Text = " "
            Assert.False(pkg.btnOK.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub RecordAddedThenDeletedLeavesTheDictionaryAsItWas()
        Dim db = TwoImportedAssets()
        LoadResolveFile(db, cWordResolved)
        Refresh(db)
        Dim before As String = Dictionary(db)

        Teach(db, True, "NOTEPAD.EXE", Sub(pkg)
                                           pkg.cmbManufacture.Text = "Acme"
                                           pkg.cmbPackageName.Text = "Editor"
                                           pkg.cmbMajorVersion.Text = "2"
                                       End Sub)
        Assert.NotEqual(before, Dictionary(db))

        ' Edit > Delete record > Software dictionary > Identifying: tick the package, Delete.
        Using del As New AuditConsole.frmDeleteSoftwareDictionaryRecord
            del.db = db
            del.Identifying = True
            del.Show()
            Dim row = del.UltraGrid1.Rows.Cast(Of Infragistics.Win.UltraWinGrid.UltraGridRow)().Single(Function(r) CStr(r.Cells(1).Value) = "Editor")
            del.UltraGrid1.ActiveCell = row.Cells(0)
            del.btnDelete.PerformClick()
            Assert.Equal(DialogResult.OK, del.DialogResult)
        End Using
        Assert.Equal(before, Dictionary(db))
    End Sub

    <Fact>
    Public Sub DeletingAPackageUnlinksItsFiles()
        Dim db = TwoImportedAssets()
        LoadResolveFile(db, cWordResolved)
        Refresh(db)

        ' The dictionary package popup's Delete identifying.
        AuditConsole.Utils.DeleteSWPackage(db, CInt(db.ExecuteScalar("SELECT AID FROM SWPackage")))

        Assert.Equal("0", db.ExecuteScalar("SELECT COUNT(*) FROM SWSignatureData"))
        Assert.Equal("0", db.ExecuteScalar("SELECT COUNT(*) FROM SWLicenceCounts"))
        Assert.Equal("0", db.ExecuteScalar("SELECT COUNT(*) FROM Win32FilesFound WHERE Win32FilesFoundPAID <> 0 OR Win32FilesFoundIdentifying <> 0"))
    End Sub

    <Fact>
    Public Sub LocalDictionaryShowsPackagesTheirFilesAndTheAssetsThatHaveThem()
        Dim db = TwoImportedAssets()
        LoadResolveFile(db, cWordResolved)
        Using browser As New AuditConsole.frmSoftwareDictionary
            browser.db = db
            browser.Show()
            Dim package = browser.UltraTree1.Nodes(0).Nodes(0)
            Assert.Equal("Microsoft Office Word From 'Microsoft Corporation'  Version 11.0", package.Text)

            browser.UltraTree1.ActiveNode = package
            package.Selected = True
            Dim file = package.Nodes(0)
            Assert.Equal("WINWORD.EXE - 1179927 - 12047064", file.Text)
            browser.UltraTree1.ActiveNode = file
            file.Selected = True

            Dim assets As New List(Of String)
            For i As Integer = 0 To file.Nodes.Count - 1
                assets.Add(file.Nodes(i).Text)
            Next
            assets.Sort()
            Assert.Equal({"PC01", "PC02"}, assets)
        End Using
    End Sub

    <Fact>
    Public Sub SoftwareFileMatchAndRegistryReportsListTheMatches()
        Dim db = TwoImportedAssets()
        LoadResolveFile(db, cWordResolved)
        Refresh(db)
        WithMainWindow(Sub(main)
                           ' A tree refresh that lands on Software dictionary records, as after a web resolve, counts the branches it rebuilt.
                           GetType(AuditConsole.frmMain).GetField("m_NodeToSelectOnTreeRefresh", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(main, main.UltraTree1.GetNodeByKey("3"))
                           Cmds(main, "ID_TreeRefresh")
                           Dialogs.CloseEach(Of AuditConsole.frmShowMessage)(Sub() MainWindowTests.Pump(4000))
                           Dim totals = CType(GetType(AuditConsole.frmMain).GetField("m_CurrentDS", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(main), DataSet).Tables(0)
                           Assert.Equal({1, 1}, totals.Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("Total"))).ToArray())

                           ' Software dictionary records > Software - file match.
                           Dim report = [Select](main, main.UltraTree1.GetNodeByKey("FileMatch"))
                           Assert.Equal("Microsoft Office Word", report.Rows(0)("Package Name"))
                           Assert.Equal(2, CInt(report.Rows(0)("Total")))

                           ' The Word package: the assets that have its file.
                           report = [Select](main, main.UltraTree1.GetNodeByKey("FileMatch").Nodes(0))
                           Assert.Equal({"PC01", "PC02"}, report.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("Asset ID"))).ToArray())

                           ' Software - registry, and its package.
                           report = [Select](main, main.UltraTree1.GetNodeByKey("RegMatch"))
                           Assert.Equal("Word", report.Rows(0)("Registered Name"))
                           report = [Select](main, main.UltraTree1.GetNodeByKey("RegMatch").Nodes(0))
                           Assert.Equal("PC01", report.Rows.Cast(Of DataRow)().Single()("Asset ID"))
                       End Sub)
    End Sub

    <Fact>
    Public Sub ExpiredLicenceRefusesTheWebResolve()
        Dim db = TwoImportedAssets()
        Using server As New ResolverServer()
            WithMainWindow(Sub(main)
                               AuditConsole.Utils.LicenceExpired = True
                               Dim told As Integer
                               Dialogs.CloseEach(Of AuditConsole.frmWebBrowser)(
                                   Sub() told = Dialogs.CloseEach(Of AuditConsole.frmShowMessage)(Sub() Cmds(main, "ID_ResolveSoftware")))
                               Assert.Equal(1, told)
                           End Sub)
            Assert.False(Directory.Exists(Path.Combine(server.Store, "uploads")))
        End Using
        Assert.Equal("0", db.ExecuteScalar("SELECT COUNT(*) FROM SWSignatureData"))
    End Sub

    ' ---- the console's own steps, as its menus join them ----

    ''' <summary>The main window on the settings' database, past its start-up dialogs (the demo's licence message and About).</summary>
    Private Shared Sub WithMainWindow(ByVal action As Action(Of AuditConsole.frmMain))
        AuditConsole.UserSettings.FirstTimeAppRun = False
        AuditConsole.UserSettings.SelfAuditNetworkScan = False
        ' No node left selected by an earlier run (the Easy builder's would open its dialog); the
        ' settings the window saves as it closes are put back.
        AuditConsole.UserSettings.SelectedAssetTreeTag = ""
        Dim config As String = CR.CR.GetConfigFile()
        Dim original As String = File.ReadAllText(config)
        Dim main As New AuditConsole.frmMain
        Dialogs.CloseEach(Of AuditConsole.frmShowMessage)(Sub() MainWindowTests.ShowPastTheAbout(main))
        Try
            ' An About the start-up work shows late is closed too.
            Dialogs.CloseEach(Of AuditConsole.frmAbout)(Sub() action(main))
        Finally
            Dialogs.CloseEach(Of AuditConsole.frmShowMessage)(Sub() main.Close())
            File.WriteAllText(config, original)
        End Try
    End Sub

    ''' <summary>Selects a tree node as a click does, and returns the report it shows.</summary>
    Private Shared Function [Select](ByVal main As AuditConsole.frmMain, ByVal node As Infragistics.Win.UltraWinTree.UltraTreeNode) As DataTable
        main.UltraTree1.ActiveNode = node
        node.Selected = True
        MainWindowTests.Pump(500)
        Dim ds = CType(GetType(AuditConsole.frmMain).GetField("m_CurrentDS", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(main), DataSet)
        Return ds.Tables(0)
    End Function

    ''' <summary>A command of the main window, as its menu runs it.</summary>
    Private Shared Sub Cmds(ByVal main As AuditConsole.frmMain, ByVal key As String)
        GetType(AuditConsole.frmMain).GetMethod("Cmds", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(main, {key})
    End Sub

    ''' <summary>A new database holding the two audits, imported by the console's loader under the demo licence.</summary>
    Private Shared Function TwoImportedAssets() As AuditConsole.DBAccess
        Dim db As New AuditConsole.DBAccess
        db.ConnectionString = TestDatabase.NewJetDatabase()
        Dialogs.CloseEach(Of AuditConsole.frmShowMessage)(Sub() AuditConsole.Utils.SetLicenceDetails())
        Dim doc As New XmlDocument
        doc.LoadXml(cAudits)
        Dim loader As New AuditConsole.LoadAsset(Nothing, doc, db, IntPtr.Zero)
        loader.LoadFromXMLDoc()
        Assert.Equal("", loader.Result)
        Assert.Equal(2, loader.AssetCount)
        Return db
    End Function

    ''' <summary>Support > Load resolve file: the resolver loads the file on its own thread while its dialog shows the
    ''' counts (the dialog has its window already, as the main window's resolver has after an earlier run). With twice, on an
    ''' empty dictionary, it loads the file again once its files are gone, as a second use of the menu: the count is this file's alone.</summary>
    Private Shared Sub LoadResolveFile(ByVal db As AuditConsole.DBAccess, ByVal xml As String, Optional ByVal twice As Boolean = False)
        Dim file As String = Path.Combine(AuditConsole.UserSettings.UserBase, "resolve" & Guid.NewGuid().ToString("N") & ".xml")
        IO.File.WriteAllText(file, xml)
        Dim doc As New XmlDocument
        doc.LoadXml(xml)
        Dim loaded As Integer = doc.SelectNodes("MatchedSoftware/Software").Count
        Dim expected As Integer = CInt(db.ExecuteScalar("SELECT COUNT(*) FROM SWSignatureData")) + loaded
        Dim resolver As New AuditConsole.frmResolveSoftware
        resolver.db = db
        Try
            OnTheDialogsThread(resolver, Sub()
                                             resolver.Show()
                                             For Each pass As Integer In If(twice, {1, 2}, {1})
                                                 If pass = 2 Then db.ExecuteNonQuery("DELETE FROM SWSignatureData")
                                                 Assert.Null(resolver.LoadResolveFile(file))
                                                 Dim until As Date = Date.Now.AddSeconds(20)
                                                 While (CInt(db.ExecuteScalar("SELECT COUNT(*) FROM SWSignatureData")) < expected OrElse resolver.IsRunning()) AndAlso Date.Now < until
                                                     MainWindowTests.Pump(100)
                                                 End While
                                                 MainWindowTests.Pump(200)
                                             Next
                                         End Sub)
            Assert.Equal(expected, CInt(db.ExecuteScalar("SELECT COUNT(*) FROM SWSignatureData")))
            Assert.Equal(CStr(loaded), resolver.txtTotalToResolve.Text)
            Assert.Equal(CStr(loaded), resolver.txtResolvedSoFar.Text)
        Finally
            resolver.Shutdown()
            resolver.Close()
        End Try
    End Sub

    ''' <summary>Tools > Refresh software dictionary: the dialog runs the refresh and closes itself.</summary>
    Private Shared Function Refresh(ByVal db As AuditConsole.DBAccess) As DialogResult
        Using frm As New AuditConsole.frmRefreshDictionary
            frm.db = db
            Dim result As DialogResult
            OnTheDialogsThread(frm, Sub() result = frm.ShowDialog())
            Return result
        End Using
    End Function

    ''' <summary>Runs the action, refusing access to a control from a thread other than its own while the dialog shows
    ''' (Mono checks it when asked), and fails on any error the console logged meanwhile: a worker that touches the
    ''' dialog's controls (the dialog is then closed, so that the test fails rather than waits).</summary>
    Private Shared Sub OnTheDialogsThread(ByVal dialog As Form, ByVal action As Action)
        Dim errors As New ErrorListener(Sub() If dialog.IsHandleCreated Then dialog.BeginInvoke(Sub() dialog.DialogResult = DialogResult.Abort))
        Dim wasChecked As Boolean = Control.CheckForIllegalCrossThreadCalls
        Dim check As EventHandler = Sub() Control.CheckForIllegalCrossThreadCalls = dialog.Visible
        AddHandler dialog.VisibleChanged, check
        Trace.Listeners.Add(errors)
        Try
            Dialogs.CloseEach(Of AuditConsole.frmShowMessage)(action)
        Finally
            RemoveHandler dialog.VisibleChanged, check
            Control.CheckForIllegalCrossThreadCalls = wasChecked
            Trace.Listeners.Remove(errors)
        End Try
        Assert.Equal("", errors.Errors.ToString())
    End Sub

    ''' <summary>Keeps the message of each error the console's LogError traces.</summary>
    Private NotInheritable Class ErrorListener
        Inherits TraceListener
        Public ReadOnly Errors As New Text.StringBuilder
        Private ReadOnly m_OnError As Action
        Private m_Next As Boolean

        Public Sub New(ByVal onError As Action)
            m_OnError = onError
        End Sub

        Public Overrides Sub Write(ByVal message As String)
        End Sub

        Public Overrides Sub WriteLine(ByVal message As String)
            SyncLock Errors
                If message.EndsWith("*** ERROR ***") Then
                    m_Next = True
                ElseIf m_Next AndAlso message.Length > 0 Then
                    Errors.AppendLine(message)
                    m_Next = False
                    m_OnError()
                End If
            End SyncLock
        End Sub
    End Class

    ''' <summary>Edit > Add record > Software dictionary: ticks the file's row (in identifying mode the package dialog is answered by fill and OK) and updates.</summary>
    Private Shared Function Teach(ByVal db As AuditConsole.DBAccess, ByVal identifying As Boolean, ByVal fileName As String, ByVal fill As Action(Of AuditConsole.frmAddSoftwareDictionaryRecord)) As DialogResult
        Using f As New AuditConsole.frmIdentifying
            f.db = db
            f.Identifying = identifying
            f.Show()
            Dim row = f.UltraGrid1.Rows.Cast(Of Infragistics.Win.UltraWinGrid.UltraGridRow)().First(Function(r) CStr(r.Cells(2).Value) = fileName)
            AnswerPackageDialog(fill, Sub() f.UltraGrid1.ActiveCell = row.Cells(0))
            f.btnUpdate.PerformClick()
            Return f.DialogResult
        End Using
    End Function

    ''' <summary>Fills each package dialog that opens during the action and presses its OK.</summary>
    Private Shared Sub AnswerPackageDialog(ByVal fill As Action(Of AuditConsole.frmAddSoftwareDictionaryRecord), ByVal action As Action)
        Dim running As Boolean = True
        Dim watcher As New Threading.Thread(Sub()
                                                While running
                                                    For Each pkg In Application.OpenForms.OfType(Of AuditConsole.frmAddSoftwareDictionaryRecord)().ToArray()
                                                        If pkg.Visible AndAlso pkg.Tag IsNot "answered" Then
                                                            pkg.Tag = "answered"
                                                            pkg.BeginInvoke(Sub()
                                                                                fill(pkg)
                                                                                pkg.btnOK.PerformClick()
                                                                            End Sub)
                                                        End If
                                                    Next
                                                    Threading.Thread.Sleep(50)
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
    End Sub

    ''' <summary>The dictionary's packages and signatures as text, to compare before and after; the fixed non-identifying package, which the teach dialog makes when it opens, is left out.</summary>
    Private Shared Function Dictionary(ByVal db As AuditConsole.DBAccess) As String
        Dim text As New Text.StringBuilder
        For Each query As String In {"SELECT AID, Company, CryPackage, MajorVersion, MinorVersion FROM SWPackage WHERE CryPackage <> '" & AuditConsole.Utils.EnDeCrypt("Manual resolved v7 Non-Identifying") & "' ORDER BY AID",
                         "SELECT AID, FileName, [Size], Magic, Identifying FROM SWSignatureData ORDER BY RowID"}
            Dim dt As New DataTable
            db.FillDataTable(query, dt)
            For Each r As DataRow In dt.Rows
                text.AppendLine(String.Join("|", r.ItemArray))
            Next
        Next
        Return text.ToString()
    End Function

    ''' <summary>The web-services stand-in on a free 127.0.0.1 port with its own store; the console's web address points at it.</summary>
    Private NotInheritable Class ResolverServer
        Implements IDisposable
        Public ReadOnly Store As String = Path.Combine(Path.GetTempPath(), "resolver" & Guid.NewGuid().ToString("N"))
        Private ReadOnly m_Process As Process
        Private ReadOnly m_OldSite As String = AuditConsole.My.Settings.AuditConsole_WebSite

        Public Sub New()
            Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
            probe.Start()
            Dim port As Integer = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
            probe.Stop()
            Dim exe As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/WebServices/bin/Debug/WebServices.exe"))
            m_Process = Process.Start(New ProcessStartInfo("mono", """" & exe & """ " & port & " """ & Store & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Assert.Equal("WebServices listening", m_Process.StandardOutput.ReadLine().Substring(0, 21))
            AuditConsole.My.Settings.Item("AuditConsole_WebSite") = "http://127.0.0.1:" & port & "/"
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            AuditConsole.My.Settings.Item("AuditConsole_WebSite") = m_OldSite
            If Not m_Process.HasExited Then m_Process.Kill()
            m_Process.WaitForExit()
        End Sub
    End Class
End Class
