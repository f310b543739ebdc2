' Stand-in for the vendor's web servers, which can't be reached from here: the registration and
' update SOAP services (wdsl/*.asmx), the software resolver pages (console/*.asp, console/xml/),
' the update downloads (wdsl/update/) and the home page that Utils.InternetOK probes. One
' HttpListener on 127.0.0.1 only; the console's settings point at it.
'
' Start:  mono WebServices.exe [port] [store folder]     (defaults: 8731, "Store" beside the exe)
' Data it answers from: versions.xml, signatures.xml and the setup files in update/, taken from
' the store folder when it holds them, else from beside the exe (where the build puts the shipped
' data files; no setup file ships). What it receives goes into the store folder: registrations/,
' uploads/, results/, manual-signatures.xml. Runs until killed.
Public Module Server

    Public ReadOnly AppBase As String = AppDomain.CurrentDomain.BaseDirectory
    Public Store As String

    Public Function Main(ByVal args() As String) As Integer
        Dim port As Integer = 8731
        If args.Length > 0 AndAlso Not Integer.TryParse(args(0), port) Then
            Console.Error.WriteLine("usage: WebServices.exe [port] [store folder]")
            Return 2
        End If
        Store = Path.GetFullPath(If(args.Length > 1, args(1), Path.Combine(AppBase, "Store")))
        Directory.CreateDirectory(Store)

        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        Try
            listener.Start()
        Catch ex As Exception
            Console.Error.WriteLine("Cannot listen on 127.0.0.1:" & port & ": " & ex.Message)
            Return 1
        End Try
        Console.WriteLine("WebServices listening on http://127.0.0.1:" & port & "/, store " & Store)

        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Threading.ThreadPool.QueueUserWorkItem(Sub(state) Answer(ctx))
        Loop
    End Function

    ''' <summary>A data file from the store folder if it holds one, else the one shipped beside the exe.</summary>
    Public Function DataFile(ByVal name As String) As String
        Dim own As String = Path.Combine(Store, name)
        Return If(File.Exists(own), own, Path.Combine(AppBase, name))
    End Function

    Private Sub Answer(ByVal ctx As HttpListenerContext)
        Dim req As HttpListenerRequest = ctx.Request
        Dim status As Integer = 200
        Dim type As String = "text/plain"
        Dim body As Byte() = Nothing
        Dim url As String = req.Url.AbsolutePath
        Dim p As String = url.ToLowerInvariant()
        Try
            If p = "/" AndAlso req.HttpMethod = "GET" Then
                type = "text/html"
                body = Encoding.UTF8.GetBytes("<html><body><h1>Audit Console web services (local stand-in)</h1></body></html>")
            ElseIf (p = "/wdsl/registration.asmx" OrElse p = "/wdsl/auditconsoleupdate.asmx") AndAlso req.HttpMethod = "POST" Then
                type = "text/xml; charset=utf-8"
                body = Encoding.UTF8.GetBytes(Soap.Answer(p.Substring(6), ReadText(req), status))
            ElseIf p = "/console/upload.asp" AndAlso req.HttpMethod = "POST" Then
                body = Encoding.ASCII.GetBytes(Resolver.Upload(ReadBytes(req)))
            ElseIf p = "/console/resolver.asp" AndAlso req.HttpMethod = "POST" Then
                Dim form = ReadForm(req)
                body = Encoding.ASCII.GetBytes(Resolver.Resolve(Field(form, "unresolved"), Field(form, "inventory")))
            ElseIf p = "/console/manresolver.asp" AndAlso req.HttpMethod = "POST" Then
                body = Encoding.ASCII.GetBytes(Resolver.ManualResolve(Field(ReadForm(req), "ManRes")))
            ElseIf p.StartsWith("/console/xml/") AndAlso req.HttpMethod = "GET" Then
                type = "text/xml; charset=utf-8"
                body = Resolver.Result(url.Substring(13))
            ElseIf p.StartsWith("/wdsl/update/") AndAlso req.HttpMethod = "GET" Then
                type = "application/octet-stream"
                body = Download(Uri.UnescapeDataString(url.Substring(13)))
            Else
                Throw New FileNotFoundException("No such page")
            End If
        Catch ex As Exception When TypeOf ex Is FileNotFoundException OrElse TypeOf ex Is DirectoryNotFoundException
            status = 404
            body = Encoding.UTF8.GetBytes("Not found: " & url)
        Catch ex As Exception
            status = 500
            body = Encoding.UTF8.GetBytes("Error: " & ex.Message)
        End Try
        Console.WriteLine(Now.ToString("HH:mm:ss") & " " & req.HttpMethod & " " & url & " -> " & status)
        Try
            ctx.Response.StatusCode = status
            ctx.Response.ContentType = type
            ctx.Response.ContentLength64 = body.Length
            ctx.Response.OutputStream.Write(body, 0, body.Length)
            ctx.Response.Close()
        Catch ex As Exception
            Console.WriteLine("  reply failed: " & ex.Message)
        End Try
    End Sub

    ''' <summary>The setup files frmDownloadFile asks for, from the update folder (store first, then beside the exe).</summary>
    Private Function Download(ByVal name As String) As Byte()
        If name.Length = 0 OrElse Path.GetFileName(name) <> name OrElse name.StartsWith(".") Then Throw New FileNotFoundException(name)
        Return File.ReadAllBytes(DataFile(Path.Combine("update", name)))
    End Function

    Private Function ReadBytes(ByVal req As HttpListenerRequest) As Byte()
        Using ms As New MemoryStream
            req.InputStream.CopyTo(ms)
            Return ms.ToArray()
        End Using
    End Function

    Private Function ReadText(ByVal req As HttpListenerRequest) As String
        Return Encoding.UTF8.GetString(ReadBytes(req))
    End Function

    ''' <summary>An application/x-www-form-urlencoded body as name/value pairs.</summary>
    Private Function ReadForm(ByVal req As HttpListenerRequest) As Dictionary(Of String, String)
        Dim form As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each pair In Encoding.ASCII.GetString(ReadBytes(req)).Split("&"c)
            Dim kv = pair.Split(New Char() {"="c}, 2)
            If kv(0).Length > 0 Then form(Unescape(kv(0))) = If(kv.Length > 1, Unescape(kv(1)), "")
        Next
        Return form
    End Function

    Private Function Unescape(ByVal s As String) As String
        Return Uri.UnescapeDataString(s.Replace("+", " "))
    End Function

    Private Function Field(ByVal form As Dictionary(Of String, String), ByVal name As String) As String
        Dim v As String = Nothing
        If Not form.TryGetValue(name, v) OrElse v.Length = 0 Then Throw New ArgumentException("Missing " & name)
        Return v
    End Function

End Module
