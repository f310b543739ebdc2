' Stand-in for shell32.dll's FindExecutable (Windows DLLs are absent here): the program associated
' with a file's type comes from this machine's own freedesktop association data, as a desktop would
' open the file: the extension's MIME type from mime.types, the MIME type's default application from
' mimeapps.list (else the first desktop entry that lists the type), and that entry's Exec program.
Imports System.Collections.Generic
Imports System.IO
Imports System.Text

Namespace Win32
    Public Class Shell32
        Private Const SE_ERR_FNF As Integer = 2
        Private Const SE_ERR_NOASSOC As Integer = 31
        ' Any value above 32 is success, as FindExecutable returns an instance handle then.
        Private Const FOUND As Integer = 42

        ''' <summary>Writes the associated program's full path into lpResult; returns 2 when the file is missing, 31 when no program is associated.</summary>
        Public Shared Function FindExecutable(ByVal lpFile As String, ByVal lpDirectory As String, ByVal lpResult As StringBuilder) As Integer
            Dim file As String = lpFile
            If Not String.IsNullOrEmpty(lpDirectory) Then file = Path.Combine(lpDirectory, lpFile)
            If Not IO.File.Exists(file) Then Return SE_ERR_FNF
            Dim mime As String = MimeType(Path.GetExtension(file).TrimStart("."c).ToLowerInvariant())
            If mime Is Nothing Then Return SE_ERR_NOASSOC
            Dim program As String = ExecProgram(DesktopEntry(mime))
            If program Is Nothing Then Return SE_ERR_NOASSOC
            lpResult.Length = 0
            lpResult.Append(program)
            Return FOUND
        End Function

        Private Shared Function Env(ByVal name As String, ByVal fallback As String) As String
            Dim value As String = Environment.GetEnvironmentVariable(name)
            Return If(String.IsNullOrEmpty(value), fallback, value)
        End Function

        Private Shared ReadOnly Property Home() As String
            Get
                Return Env("HOME", "/")
            End Get
        End Property

        Private Shared Function MimeType(ByVal extension As String) As String
            If extension.Length = 0 Then Return Nothing
            For Each table As String In New String() {Path.Combine(Home, ".mime.types"), "/etc/mime.types"}
                If Not IO.File.Exists(table) Then Continue For
                For Each line As String In IO.File.ReadAllLines(table)
                    Dim words As String() = line.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                    If words.Length < 2 OrElse words(0).StartsWith("#") Then Continue For
                    If Array.IndexOf(words, extension, 1) > 0 Then Return words(0)
                Next
            Next
            Return Nothing
        End Function

        ''' <summary>The applications folders, most personal first (XDG_DATA_HOME, then XDG_DATA_DIRS).</summary>
        Private Shared Function ApplicationDirs() As List(Of String)
            Dim dirs As New List(Of String) From {Path.Combine(Env("XDG_DATA_HOME", Path.Combine(Home, ".local/share")), "applications")}
            For Each d As String In Env("XDG_DATA_DIRS", "/usr/local/share:/usr/share").Split(":"c)
                If d.Length > 0 Then dirs.Add(Path.Combine(d, "applications"))
            Next
            Return dirs
        End Function

        ''' <summary>The desktop entry file for the type: the default in a mimeapps.list, else the first entry listing the type.</summary>
        Private Shared Function DesktopEntry(ByVal mime As String) As String
            Dim lists As New List(Of String) From {Path.Combine(Env("XDG_CONFIG_HOME", Path.Combine(Home, ".config")), "mimeapps.list")}
            For Each d As String In Env("XDG_CONFIG_DIRS", "/etc/xdg").Split(":"c)
                If d.Length > 0 Then lists.Add(Path.Combine(d, "mimeapps.list"))
            Next
            For Each d As String In ApplicationDirs()
                lists.Add(Path.Combine(d, "mimeapps.list"))
            Next
            For Each list As String In lists
                For Each id As String In Defaults(list, mime)
                    Dim entry As String = FindEntry(id)
                    If entry IsNot Nothing Then Return entry
                Next
            Next
            For Each d As String In ApplicationDirs()
                If Not Directory.Exists(d) Then Continue For
                For Each entry As String In Directory.GetFiles(d, "*.desktop")
                    Dim types As String = Key(entry, "MimeType")
                    If types IsNot Nothing AndAlso Array.IndexOf(types.Split(";"c), mime) >= 0 Then Return entry
                Next
            Next
            Return Nothing
        End Function

        Private Shared Function Defaults(ByVal list As String, ByVal mime As String) As String()
            If Not IO.File.Exists(list) Then Return New String() {}
            Dim inDefaults As Boolean = False
            For Each line As String In IO.File.ReadAllLines(list)
                Dim t As String = line.Trim()
                If t.StartsWith("[") Then
                    inDefaults = (t = "[Default Applications]")
                ElseIf inDefaults AndAlso t.StartsWith(mime & "=") Then
                    Return t.Substring(mime.Length + 1).Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
                End If
            Next
            Return New String() {}
        End Function

        Private Shared Function FindEntry(ByVal id As String) As String
            For Each d As String In ApplicationDirs()
                Dim entry As String = Path.Combine(d, id)
                If IO.File.Exists(entry) Then Return entry
            Next
            Return Nothing
        End Function

        ''' <summary>A key of the entry's [Desktop Entry] group.</summary>
        Private Shared Function Key(ByVal entry As String, ByVal name As String) As String
            Dim inGroup As Boolean = False
            For Each line As String In IO.File.ReadAllLines(entry)
                Dim t As String = line.Trim()
                If t.StartsWith("[") Then
                    inGroup = (t = "[Desktop Entry]")
                ElseIf inGroup AndAlso t.StartsWith(name & "=") Then
                    Return t.Substring(name.Length + 1)
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>The full path of the program an entry's Exec line starts (its first word, quotes removed, looked up on PATH).</summary>
        Private Shared Function ExecProgram(ByVal entry As String) As String
            If entry Is Nothing Then Return Nothing
            Dim exec As String = Key(entry, "Exec")
            If String.IsNullOrEmpty(exec) Then Return Nothing
            Dim program As String
            If exec.StartsWith("""") Then
                program = exec.Substring(1, Math.Max(exec.IndexOf(""""c, 1) - 1, 0))
            Else
                program = exec.Split(" "c)(0)
            End If
            If program.Contains("/") Then Return If(IO.File.Exists(program), program, Nothing)
            For Each d As String In Env("PATH", "/usr/bin:/bin").Split(":"c)
                If d.Length > 0 AndAlso IO.File.Exists(Path.Combine(d, program)) Then Return Path.Combine(d, program)
            Next
            Return Nothing
        End Function
    End Class
End Namespace
