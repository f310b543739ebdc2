' Create, open and read a database through the console's own code.
Public Class DatabaseTests
    <Fact>
    Public Sub NewDatabaseHasTheVersionTheConsoleExpects()
        Dim connection As String = TestDatabase.NewJetDatabase()

        Assert.Equal("UpToDate", AuditConsole.Utils.GetUpgradeFile(AuditConsole.Utils.GetDBVersion(connection)))
    End Sub
End Class
