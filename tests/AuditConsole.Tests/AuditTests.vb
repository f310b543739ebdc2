' Drives the console's audit, scan and WMI browser through its own forms and checks what lands in
' the database. Main-window commands reach frmMain's private Cmds method by reflection. Respond
' runs each action on the test thread while a background watcher posts answers to every modal form
' that opens: message and About boxes are closed with OK, and any other form goes to a
' caller-given answer. Scalar reads results back through the console's DBAccess on
' UserSettings.DataBaseConnection, so settings must be loaded first, through NewJetDatabase or
' LoadSettings. FailedAssetList is shared static state and is cleared before the tests that assert
' on it.
Imports System.Threading
Imports System.Windows.Forms

' Network scan and audit: this machine audited through WMI, other hosts failing, scans of a loopback
' range and of the directory, the WMI browser and the scan options. Every address is in 127.0.0.0/8
' or a name that does not resolve.
Public Class AuditTests
    ''' <summary>
    ''' Audited assets are matched by this exact machine name, both in AssetID suffixes and in
    ''' PC_Name.
    ''' </summary>
    Private Shared ReadOnly ThisPC As String = Environment.MachineName

    <Fact>
    Public Sub AuditThisPCAddsThisMachineWithItsOwnHardware()
        WithMainWindow(Sub(main) Cmds(main, "ID_AuditThisPC"))

        ' The LIKE pattern matches an AssetID of any prefix ending in a backslash and the machine
        ' name. Scalar returns text, so counts compare as "1", not 1.
        Assert.Equal("1", Scalar("SELECT COUNT(*) FROM Asset WHERE AssetID LIKE '%\" & ThisPC & "'"))
        Assert.Equal(ThisPC, Scalar("SELECT PC_Name FROM Win32_ComputerSystem"))
        Assert.True(CLng(Scalar("SELECT PC_TotalPhysicalMemory FROM Win32_ComputerSystem")) > 0)
        Assert.Contains(OsName(), Scalar("SELECT Caption FROM Win32_OperatingSystem"))
        Assert.NotEqual("0", Scalar("SELECT COUNT(*) FROM Win32_Processor"))
        ' The root filesystem is expected as exactly one logical disk whose DeviceID is "/".
        Assert.Equal("1", Scalar("SELECT COUNT(*) FROM Win32_LogicalDisk WHERE DeviceID = '/'"))
        ' GetPhysicalAddress().ToString() gives hex digits with no separators, so the stored
        ' MACAddress has its colons removed before the comparison. First() throws if every
        ' interface is loopback.
        Dim mac As String = Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces().
            Where(Function(n) n.NetworkInterfaceType <> Net.NetworkInformation.NetworkInterfaceType.Loopback).
            First().GetPhysicalAddress().ToString()
        Assert.Equal("1", Scalar("SELECT COUNT(*) FROM Win32_NetworkAdapter WHERE REPLACE(MACAddress, ':', '') = '" & mac & "'"))
    End Sub

    <Fact>
    Public Sub AuditByLoopbackAddressUpdatesTheSameAsset()
        WithMainWindow(Sub(main)
                           Cmds(main, "ID_AuditThisPC")
                           Cmds(main, "ID_AuditViaIpAddress", AuditAddress("127.0.0.1"))
                       End Sub)

        Assert.Equal("1", Scalar("SELECT COUNT(*) FROM Asset"))
        Assert.Equal("1", Scalar("SELECT COUNT(*) FROM Win32_ComputerSystem"))
    End Sub

    <Fact>
    Public Sub AuditOfAnotherHostFailsIsListedAndTheListIsCleared()
        Dim messages As New List(Of String)
        Dim listed As Boolean
        WithMainWindow(Sub(main)
                           Cmds(main, "ID_AuditViaIpAddress", AuditAddress("127.0.0.2"), messages)
                           ' This is read before ID_ClearFailedAssetList runs, because that
                           ' command empties this same shared list.
                           listed = AuditConsole.frmAuditAssets.FailedAssetList.Contains("127.0.0.2")
                           Cmds(main, "ID_ClearFailedAssetList", Nothing, messages)
                       End Sub)

        Assert.Contains(messages, Function(m) m.StartsWith("Audit of 127.0.0.2 Failed") AndAlso m.Contains("RPC server is unavailable"))
        Assert.True(listed)
        Assert.Contains("Failed asset list has been cleared", messages)
        Assert.Empty(AuditConsole.frmAuditAssets.FailedAssetList)
        Assert.Equal("0", Scalar("SELECT COUNT(*) FROM Asset"))
    End Sub

    <Fact>
    Public Sub AuditOfTheRemoteHostAsksForTheLogonAndLoadsThisMachine()
        Dim host As String = "127.0.0." & New Random().Next(3, 255)
        Dim asked As String = Nothing
        ' The variable pairs this host with the user and password the logon form is filled with
        ' below.
        Environment.SetEnvironmentVariable("AUDIT_WMI_REMOTE", host & ";auditor;s3cret")
        Try
            ' Each modal form passes through both checks. AuditAddress ignores any form that is
            ' not the address dialog, and the logon branch returns early for any form that is not
            ' frmLogon.
            WithMainWindow(Sub(main) Cmds(main, "ID_AuditViaIpAddress", Sub(f)
                                                                             AuditAddress(host)(f)
                                                                             Dim logon = TryCast(f, AuditConsole.frmLogon)
                                                                             If logon Is Nothing Then Return
                                                                             asked = logon.lblRemoteSystem.Text
                                                                             logon.txtUserID.Text = "auditor"
                                                                             logon.txtPassword.Text = "s3cret"
                                                                             logon.btnOK.PerformClick()
                                                                         End Sub))
        Finally
            ' This is cleared in Finally, so a failing audit does not leave the variable set for
            ' later tests in the same process.
            Environment.SetEnvironmentVariable("AUDIT_WMI_REMOTE", Nothing)
        End Try

        Assert.Equal(host, asked)
        Assert.Equal("1", Scalar("SELECT COUNT(*) FROM Asset WHERE AssetID LIKE '%\" & ThisPC & "'"))
    End Sub

    <Fact>
    Public Sub AuditOfThisMachineByItsNameInOtherLettersWithALogonSucceeds()
        TestDatabase.LoadSettings()
        ' This flips the case of the whole name, for example "BOX1" becomes "box1" and "Box1"
        ' becomes "BOX1", so it differs from MachineName wherever the name has letters.
        Dim name As String = If(ThisPC = ThisPC.ToUpper(), ThisPC.ToLower(), ThisPC.ToUpper())
        ' As the batch audit runs it, with the Connect as user and password the form was given.
        Dim audit As New AuditConsole.RemoteAudit(Nothing, New Xml.XmlDocument, name, "auditor", "s3cret")
        audit.DoWMIAudit()

        ' An empty Result after DoWMIAudit is taken as success, with no error text.
        Assert.Equal("", audit.Result)
    End Sub

    <Fact>
    Public Sub BatchAuditLoadsThisMachineAndListsTheHostThatFails()
        TestDatabase.NewJetDatabase()
        ' SetLicenceDetails runs under Respond so any message it shows is closed.
        Respond(Sub() AuditConsole.Utils.SetLicenceDetails(), Nothing)
        AuditConsole.frmAuditAssets.FailedAssetList.Clear()
        Dim found As New DataTable("AssetsFound")
        found.Columns.Add("Domain")
        found.Columns.Add("ServerName")
        ' The failed list later keys hosts as Domain\ServerName, so this row is expected as "IP
        ' Address\nosuchhost.invalid".
        found.Rows.Add("IP Address", "127.0.0.1")
        found.Rows.Add("IP Address", "nosuchhost.invalid")
        Dim form As New AuditConsole.frmAuditAssets
        form.UpdateNetworkResource = found
        form.Show()
        ' The user ticks each row's Audit? box.
        Answers.ClickCell(Find(form, "UltraGrid1"), 0, 0)
        Answers.ClickCell(Find(form, "UltraGrid1"), 1, 0)
        Find(form, "btnStart").PerformClick()
        ' The test waits up to 60 s for the status label to read "Complete" before reading the
        ' grid.
        PumpUntil(Function() form.lblStatus.Text = "Complete", 60000)
        ' The grid's DataSource is a DataSet, and the rows of its first table are in the order
        ' they were added, so index 0 is 127.0.0.1.
        Dim status As String() = CType(Find(form, "UltraGrid1").DataSource, DataSet).Tables(0).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Status"))).ToArray()
        form.Shutdown()
        form.ShutdownDB()
        form.Close()

        Assert.Equal("Audited", status(0))
        Assert.StartsWith("Audit failed", status(1))
        Assert.Equal(New String() {"IP Address\nosuchhost.invalid"}, AuditConsole.frmAuditAssets.FailedAssetList.Cast(Of String).ToArray())
        Assert.Equal("1", Scalar("SELECT COUNT(*) FROM Asset WHERE AssetID LIKE '%\" & ThisPC & "'"))
    End Sub

    <Fact>
    Public Sub ScanOfALoopbackRangeListsThisMachine()
        TestDatabase.LoadSettings()
        ' Only the name/IP list source is left on, so the result comes only from the ranges given.
        AuditConsole.UserSettings.Option_UseNetBIOS = False
        AuditConsole.UserSettings.Option_UseActiveDirectory = False
        AuditConsole.UserSettings.Option_UseNameIPAddressList = True

        Dim servers = Scan(Sub(ranges) ranges.Rows.Add("127.0.0.1", "127.0.0.3"))

        Assert.Contains("IP Address\127.0.0.1", servers)
        Assert.All(servers, Sub(s) Assert.Matches("^IP Address\\127\.0\.0\.[1-3]$", s))
    End Sub

    <Fact>
    Public Sub DirectoryScanListsTheDirectorysComputers()
        TestDatabase.LoadSettings()
        ' A new GUID folder keeps this directory's state apart from any earlier run.
        Dim state As String = Path.Combine(Path.GetTempPath(), "auditldap" & Guid.NewGuid().ToString("N"))
        ' The empty command starts the server. It is stopped in Finally so a failing scan does not
        ' leave it running.
        LdapServer(state, "")
        AuditConsole.UserSettings.Option_UseNetBIOS = False
        AuditConsole.UserSettings.Option_UseActiveDirectory = True
        AuditConsole.UserSettings.Option_UseNameIPAddressList = False
        ' The setting is server and base DN, separated by a slash. The user name and password are
        ' empty.
        AuditConsole.UserSettings.Option_LDAP = "127.0.0.1/dc=test,dc=local"
        AuditConsole.UserSettings.Option_ADUserName = ""
        AuditConsole.UserSettings.Option_ADPassword = ""

        Dim servers As List(Of String)
        Try
            ' No ranges are added, so the directory is the only source of servers.
            servers = Scan(Sub(ranges)
                           End Sub)
        Finally
            LdapServer(state, "stop")
        End Try

        ' Both sides are sorted, so order does not matter. A computer in a child domain keeps that
        ' domain as its prefix.
        Assert.Equal(New String() {"test.local\pc01", "test.local\pc02", "test.local\srv01", "branch.test.local\pc03"}.OrderBy(Function(s) s), servers.OrderBy(Function(s) s))
    End Sub

    <Fact>
    Public Sub IPRangesKeepTheOthersWhenOneIsRemoved()
        Dim ranges As New DataTable("NetworkScanList")
        ranges.Columns.Add("StartAddr")
        ranges.Columns.Add("EndAddr")
        ranges.Rows.Add("127.0.0.1", "127.0.0.3")
        ' As the console reads them back from its scan file: unchanged rows.
        ranges.AcceptChanges()
        Dim messages As New List(Of String)
        Dim form As New AuditConsole.frmIPAddressToScan
        form.dtNetworkScanList = ranges
        Respond(Sub()
                    form.Show()
                    SetAddress(form, "txtStart", 127, 0, 1, 1)
                    SetAddress(form, "txtEnd", 127, 0, 1, 4)
                    ' 579 typed into the last octet: the editor keeps it at 255.
                    Find(form, "txtEnd4").Controls(0).Text = "579"
                    Find(form, "btnAdd").PerformClick()
                    ' Row 0 is the range that was already there, so after Remove only the new
                    ' range should remain.
                    Find(form, "UltraGrid1").Rows(0).Selected = True
                    Find(form, "btnRemove").PerformClick()
                    Find(form, "btnOK").PerformClick()
                    form.Close()
                End Sub, Nothing, messages)

        ' An empty list means the form showed no message box.
        Assert.Empty(messages)
        ' The remaining row's end octet reads 255, not 579 or 4.
        Assert.Equal(New String() {"127.0.1.1-127.0.1.255"}, ranges.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString & "-" & r(1).ToString).ToArray())
    End Sub

    <Fact>
    Public Sub WMIBrowserShowsThisMachinesClassesAndAQuerysRows()
        TestDatabase.LoadSettings()
        Dim form As New AuditConsole.frmWMIBrowser
        form.Show()
        Dim tree As Object = Find(form, "UltraTree1")
        ' The root node's children are the WMI class names shown for this machine.
        Dim root As Object = tree.Nodes(0)
        Dim classes As String() = Enumerable.Range(0, root.Nodes.Count).Select(Function(i) CStr(root.Nodes(i).Text)).ToArray()
        Dim node As Object = root.Nodes(Array.IndexOf(classes, "Win32_OperatingSystem"))
        ' Activating and selecting the node loads that class's rows into UltraGrid1 as a
        ' DataTable.
        tree.ActiveNode = node
        node.Selected = True
        Dim rows As DataTable = CType(Find(form, "UltraGrid1").DataSource, DataTable)
        form.Close()

        Assert.Contains("Win32_ComputerSystem", classes)
        Assert.Contains("Win32_Processor", classes)
        Assert.Equal(1, rows.Rows.Count)
        Assert.Equal(ThisPC, rows.Rows(0)("CSName"))
        Assert.Contains(OsName(), CStr(rows.Rows(0)("Caption")))
    End Sub

#Region " Helpers "

    ''' <summary>Runs the scan dialog on a new scan list, as the main form's scan does, and returns Domain\ServerName of what it found.</summary>
    Private Shared Function Scan(ByVal fill As Action(Of DataTable)) As List(Of String)
        ' The columns are typed String. fill adds its rows before the form receives the table.
        Dim ranges As New DataTable("NetworkScanList")
        ranges.Columns.Add("StartAddr", GetType(String))
        ranges.Columns.Add("EndAddr", GetType(String))
        fill(ranges)
        Dim form As New AuditConsole.frmScanning
        form.dtNetworkScanList = ranges
        ' ShowDialog blocks until the scan ends and closes the dialog, and the scan must end with
        ' OK.
        Assert.Equal(DialogResult.OK, form.ShowDialog())
        Return form.currentServers.Cast(Of AuditConsole.ServerNodes.ServerNames.Server).Select(Function(s) s.Domain & "\" & s.ServerName).ToList()
    End Function

    ''' <summary>Starts (or with "stop", stops) the directory of stubs/Ldap, slapd on 127.0.0.1:389, with its state in that folder.</summary>
    Private Shared Sub LdapServer(ByVal state As String, ByVal command As String)
        ' The path climbs five folders from the test binaries folder to the stubs/Ldap script.
        Dim script As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/Ldap/start.sh"))
        ' The script path is quoted so spaces survive. The command is "" to start the server or
        ' "stop" to stop it.
        Dim info As New ProcessStartInfo("bash", """" & script & """ " & command)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        ' The script receives the state folder through LDAP_STATE.
        info.EnvironmentVariables("LDAP_STATE") = state
        Using p As Process = Process.Start(info)
            ' Standard output is read to its end before WaitForExit, so a full pipe cannot block
            ' the script.
            p.StandardOutput.ReadToEnd()
            p.WaitForExit()
        End Using
    End Sub

    ''' <summary>The answer to the audit-by-address dialog: this address, then Audit.</summary>
    Private Shared Function AuditAddress(ByVal address As String) As Action(Of Form)
        ' The returned action ignores any other form, so it can be combined with other answers, as
        ' the logon test does.
        Return Sub(f)
                   Dim dlg = TryCast(f, AuditConsole.frmAuditViaIPAddress)
                   If dlg Is Nothing Then Return
                   Find(dlg, "txtIPAddress").Text = address
                   Find(dlg, "btnAudit").PerformClick()
               End Sub
    End Function

    ''' <summary>
    ''' Runs action while each form it shows is answered once: the console's messages are noted and
    ''' closed with OK, any other form is given to answer.
    ''' </summary>
    Private Shared Sub Respond(ByVal action As Action, ByVal answer As Action(Of Form), Optional ByVal messages As List(Of String) = Nothing)
        ' seen ensures each form is answered at most once, even though the watcher rescans every
        ' 50 ms while the form stays open.
        Dim seen As New HashSet(Of Form)
        Dim running As Boolean = True
        Dim watcher As New Thread(Sub()
                                      While running
                                          ' ToArray takes a snapshot, because the UI thread may
                                          ' open or close forms while the watcher enumerates them.
                                          For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                              ' Only visible modal forms are answered. The main
                                              ' window and other modeless forms are left alone.
                                              If f.Visible AndAlso f.Modal AndAlso Not seen.Contains(f) Then
                                                  seen.Add(f)
                                                  ' BeginInvoke posts the answer to the form's UI
                                                  ' thread, since controls must not be touched from
                                                  ' the watcher thread.
                                                  f.BeginInvoke(Sub()
                                                                    If TypeOf f Is AuditConsole.frmShowMessage Then
                                                                        If messages IsNot Nothing Then messages.Add(CType(f, AuditConsole.frmShowMessage).lblMessage.Text)
                                                                        ' Setting DialogResult on a modal form ends its
                                                                        ' ShowDialog call.
                                                                        f.DialogResult = DialogResult.OK
                                                                    ElseIf TypeOf f Is AuditConsole.frmAbout Then
                                                                        f.DialogResult = DialogResult.OK
                                                                    ElseIf answer IsNot Nothing Then
                                                                        answer(f)
                                                                    End If
                                                                End Sub)
                                              End If
                                          Next
                                          Thread.Sleep(50)
                                      End While
                                  End Sub)
        watcher.IsBackground = True
        watcher.Start()
        Try
            ' The action runs on the calling thread. A modal form it opens blocks here, and the
            ' posted answers run inside that form's own message loop.
            action()
            ' One more second of pumping lets posted answers and follow-up work finish after the
            ' action returns.
            Pump(1000)
        Finally
            ' Clearing running and then joining means no new answer is posted once Respond
            ' returns.
            running = False
            watcher.Join()
        End Try
    End Sub

    ''' <summary>A new database and the console's main window, shown and started as at a normal start, for the work given.</summary>
    Private Shared Sub WithMainWindow(ByVal work As Action(Of AuditConsole.frmMain))
        ' Each main-window test gets a new database, the same start-up options and an empty failed
        ' list before the window is created.
        TestDatabase.NewJetDatabase()
        AuditConsole.UserSettings.FirstTimeAppRun = False
        AuditConsole.UserSettings.SelfAuditNetworkScan = False
        AuditConsole.frmAuditAssets.FailedAssetList.Clear()
        Dim main As New AuditConsole.frmMain
        Respond(Sub()
                    main.Show()
                    ' Four seconds of pumping let the window's start-up run. Respond closes any
                    ' message or About box it shows.
                    Pump(4000)
                End Sub, Nothing)
        Try
            work(main)
        Finally
            ' The close also runs under Respond, so a message shown on closing is answered.
            Respond(Sub() main.Close(), Nothing)
        End Try
    End Sub

    ''' <summary>The main window's command for this tool key, as its menus and toolbars call it.</summary>
    Private Shared Sub Cmds(ByVal main As AuditConsole.frmMain, ByVal key As String, Optional ByVal answer As Action(Of Form) = Nothing, Optional ByVal messages As List(Of String) = Nothing)
        ' Cmds is a private instance method that takes the tool key. An exception inside it
        ' arrives wrapped in a TargetInvocationException.
        Respond(Sub() GetType(AuditConsole.frmMain).GetMethod("Cmds", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(main, New Object() {key}), answer, messages)
    End Sub

    ''' <summary>The form's control of this name (as Object: the tests reach the controls' members late bound).</summary>
    Private Shared Function Find(ByVal form As Form, ByVal name As String) As Object
        ' The search includes nested controls. Single throws if no control, or more than one, has
        ' this name.
        Return form.Controls.Find(name, True).Single()
    End Function

    ''' <summary>Types an address into the four octet editors named prefix1 to prefix4.</summary>
    Private Shared Sub SetAddress(ByVal form As Form, ByVal prefix As String, ParamArray octets As Integer())
        For i As Integer = 0 To 3
            ' For example, prefix "txtStart" sets txtStart1 to txtStart4 through their late-bound
            ' Value. octets needs at least four items.
            Find(form, prefix & (i + 1)).Value = octets(i)
        Next
    End Sub

    ''' <summary>One value from the test's database, read through the console's own database access.</summary>
    Private Shared Function Scalar(ByVal sql As String) As String
        ' Each call opens its own DBAccess and shuts it in Finally, so no connection stays open
        ' between reads.
        Dim db As New AuditConsole.DBAccess
        Try
            db.ConnectionString = AuditConsole.UserSettings.DataBaseConnection
            Return db.ExecuteScalar(sql)
        Finally
            db.Shutdown()
        End Try
    End Function

    ''' <summary>This machine's operating system name, from /etc/os-release.</summary>
    Private Shared Function OsName() As String
        ' This takes the NAME= line and strips its quotes, so NAME="Some Linux" gives Some Linux.
        Return File.ReadAllLines("/etc/os-release").First(Function(l) l.StartsWith("NAME=")).Substring(5).Trim(""""c)
    End Function

    Private Shared Sub Pump(ByVal milliseconds As Integer)
        ' done never returns True, so this always pumps for the full time.
        PumpUntil(Function() False, milliseconds)
    End Sub

    Private Shared Sub PumpUntil(ByVal done As Func(Of Boolean), ByVal milliseconds As Integer)
        Dim until As Date = Date.Now.AddMilliseconds(milliseconds)
        ' done is checked before each pump, so a condition that is already met returns without
        ' pumping.
        While Date.Now < until AndAlso Not done()
            Application.DoEvents()
            Application.RaiseIdle(EventArgs.Empty)   ' as the console's message loop does; Mono's DoEvents does not
            Thread.Sleep(20)
        End While
    End Sub

#End Region
End Class
