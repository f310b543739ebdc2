' Start-up: the settings file, and the unlicensed demo the console runs as.
Public Class StartupTests
    <Fact>
    Public Sub SettingsAreSavedAndReadBackAtTheNextStart()
        Dim config As String = CR.CR.GetConfigFile()
        Dim original As String = File.ReadAllText(config)
        Try
            Assert.True(AuditConsole.UserSettings.LoadUserSettings())
            AuditConsole.UserSettings.Console_Width = 777
            AuditConsole.UserSettings.FirstTimeAppRun = False
            Assert.True(AuditConsole.UserSettings.SaveUserSettings())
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
        Dim shown As Integer = Dialogs.CloseEach(Of AuditConsole.frmShowMessage)(Sub() exceeded = AuditConsole.Utils.SetLicenceDetails())

        Assert.True(exceeded)
        Assert.Equal(1, shown)
        Assert.True(AuditConsole.Utils.IsDemo)
        Assert.Equal(100, AuditConsole.Utils.TotalAssetsAllowed)
        Assert.Contains("[Invalid License]", AuditConsole.Utils.ConsoleTitle)
    End Sub
End Class
