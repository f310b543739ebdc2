' Start-up: the settings file, and the unlicensed demo the console runs as.
Public Class StartupTests
    <Fact>
    Public Sub SettingsAreSavedAndReadBackAtTheNextStart()
        ' The test writes to the real settings file, so its text is kept here and written back in
        ' Finally, which leaves the next test the file exactly as it was.
        Dim config As String = CR.CR.GetConfigFile()
        Dim original As String = File.ReadAllText(config)
        Try
            Assert.True(AuditConsole.UserSettings.LoadUserSettings())
            AuditConsole.UserSettings.Console_Width = 777
            AuditConsole.UserSettings.FirstTimeAppRun = False
            Assert.True(AuditConsole.UserSettings.SaveUserSettings())
            ' The values are changed after the save, so the checks below pass only if
            ' LoadUserSettings really reads them from the file: 777 is saved, 1 sits in memory,
            ' and 777 must come back.
            AuditConsole.UserSettings.Console_Width = 1
            AuditConsole.UserSettings.FirstTimeAppRun = True

            Assert.True(AuditConsole.UserSettings.LoadUserSettings())
            Assert.Equal(777, AuditConsole.UserSettings.Console_Width)
            Assert.False(AuditConsole.UserSettings.FirstTimeAppRun)
        Finally
            File.WriteAllText(config, original)
        End Try
    End Sub

    <Fact>
    Public Sub WithoutALicenceTheConsoleRunsAsTheDemo()
        Dim exceeded As Boolean
        ' As at the start, before a main window owns the console's messages.
        AuditConsole.Utils.ConsoleWindow_hWnd = Nothing
        ' CloseEach runs SetLicenceDetails, closes each frmShowMessage that it raises and returns
        ' how many there were. With no licence there must be exactly one message, and the check's
        ' result must be True.
        Dim shown As Integer = Dialogs.CloseEach(Of AuditConsole.frmShowMessage)(Sub() exceeded = AuditConsole.Utils.SetLicenceDetails())

        Assert.True(exceeded)
        Assert.Equal(1, shown)
        Assert.True(AuditConsole.Utils.IsDemo)
        Assert.Equal(100, AuditConsole.Utils.TotalAssetsAllowed)
        Assert.Contains("[Invalid License]", AuditConsole.Utils.ConsoleTitle)
    End Sub

    <Fact>
    Public Sub SplashScreenClosedRightAfterItIsShownGoesAway()
        TestDatabase.LoadSettings()
        Dim splash As New AuditConsole.SplashScreenBackgroundWorker
        ' As a main window that loads quickly does: closed before the worker has put it up.
        splash.ShowSplashScreen()
        splash.CloseSplashScreen()
        ' The pause gives the background worker time to show the splash if the early close was
        ' lost.
        Threading.Thread.Sleep(3000)
        Dim open As AuditConsole.frmSplashScreen() = System.Windows.Forms.Application.OpenForms.OfType(Of AuditConsole.frmSplashScreen)().ToArray()
        For Each f As AuditConsole.frmSplashScreen In open
            ' Any splash left open is closed on its own thread through Invoke, so a failing run
            ' leaves no window behind. The array was taken before the close, so the assertion
            ' still sees what was open.
            f.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf f.Close))
        Next

        Assert.Empty(open)
    End Sub

    <Fact>
    Public Sub HelpSwitchShowsTheUsageAndEnds()
        Using console As Process = ConsoleProcess.Start("/H")
            ' Answering the usage window must end the process with exit code 0.
            ConsoleProcess.Answer(ConsoleProcess.WaitForWindow("AuditConsole"), console)
            Assert.True(console.HasExited)
            Assert.Equal(0, console.ExitCode)
        End Using
    End Sub

    <Fact>
    Public Sub ASecondCopyIsRefusedWhileOneRuns()
        Using first As Process = ConsoleProcess.Start("/H")
            ' The first copy is held at its usage window so that it is still running while the
            ' second one starts.
            Dim usage As String = ConsoleProcess.WaitForWindow("AuditConsole")
            Dim second As Process = ConsoleProcess.Start("")
            Try
                ' Started alone, the second copy would show the setup wizard; here it says it is
                ' already running and ends once that is answered.
                ConsoleProcess.Answer(ConsoleProcess.WaitForWindow("AuditConsole", usage), second)
                Assert.True(second.HasExited)
                Assert.False(first.HasExited)
            Finally
                ' Answering the first copy's usage lets it exit, and the second is killed if it is
                ' still running, so no process outlives the test.
                ConsoleProcess.Answer(usage, first)
                If Not second.HasExited Then second.Kill()
                second.Dispose()
            End Try
        End Using
    End Sub
End Class
