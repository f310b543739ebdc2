' The console started as its own program, from a copy of its folder, and its message boxes answered
' the way a user does (xdotool on the test's display).
Public Module ConsoleProcess
    Private m_Folder As String

    ''' <summary>Starts the console with these switches; it runs from a folder of its own, with its own settings file.</summary>
    Public Function Start(ByVal switches As String) As Process
        If m_Folder Is Nothing Then
            m_Folder = Path.Combine(Path.GetTempPath(), "consoleapp" & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(m_Folder)
            For Each f As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
                File.Copy(f, Path.Combine(m_Folder, Path.GetFileName(f)))
            Next
        End If
        Dim info As New ProcessStartInfo("mono", "AuditConsole.exe " & switches)
        info.WorkingDirectory = m_Folder
        info.UseShellExecute = False
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        Return Process.Start(info)
    End Function

    ''' <summary>The id of a shown window with this title, other than the one given, once there is one.</summary>
    Public Function WaitForWindow(ByVal title As String, Optional ByVal other As String = "") As String
        For attempt As Integer = 1 To 100
            Dim found As String = XDoTool("search --onlyvisible --name ^" & title & "$").Split(ChrW(10)).FirstOrDefault(Function(w) w <> "" AndAlso w <> other)
            If found IsNot Nothing Then Return found
            Threading.Thread.Sleep(200)
        Next
        Throw New TimeoutException("no window " & title)
    End Function

    ''' <summary>Presses Return in that window, which answers its default button, until the process ends.</summary>
    Public Sub Answer(ByVal window As String, ByVal owner As Process)
        For attempt As Integer = 1 To 10
            XDoTool("windowfocus --sync " & window)
            XDoTool("key Return")
            If owner.WaitForExit(2000) Then Return
        Next
    End Sub

    Public Function XDoTool(ByVal arguments As String) As String
        Dim info As New ProcessStartInfo("timeout", "30 xdotool " & arguments)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Using p As Process = Process.Start(info)
            Dim output As String = p.StandardOutput.ReadToEnd().Trim()
            p.WaitForExit()
            Return output
        End Using
    End Function
End Module
