' An .inv file as the console's export writes it (LZW-compressed audit XML) and its import reads it back.
Public Class InvFileTests
    <Fact>
    Public Sub ExportedInvFileIsReadBackByTheImport()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "inv" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        AuditConsole.UserSettings.UserBase = folder
        Dim xml As New MemoryStream(Text.Encoding.UTF8.GetBytes("<galnoFen><AuditMachine/><AuditMachine/></galnoFen>"))
        Dim invFile As String = Path.Combine(folder, "PC01.inv")
        Using output As FileStream = File.Create(invFile)
            Call New LZW.Codec().CompressMemoryStream(xml).WriteTo(output)
        End Using

        Dim loader As New AuditConsole.LoadAsset(Nothing, invFile, Nothing, IntPtr.Zero)
        loader.CheckINVFile()

        Assert.Equal("", loader.Result)
        Assert.Equal(2, loader.AssetCount)
    End Sub
End Class
