' Stand-in for the vendor's master software dictionary pages, which can't be reached from here, as
' frmResolveSoftware.vb calls them:
'   console/upload.asp      POST of an LZW-compressed (LZW.Codec) XML file; stored under a short
'                           ref, which is the whole answer.
'   console/resolver.asp    unresolved=<ref>&inventory=<ref>: expands both uploads, looks each
'                           <Unresolved>/UnmatchedSoftware/Software up in signatures.xml (and the
'                           manual resolutions received so far) and stores the matches as
'                           <MatchedSoftware> under a new ref, which is the answer.
'   console/xml/<ref>       that result file.
'   console/manresolver.asp ManRes=<ref>: adds the uploaded <ManuallyResolved> software to
'                           <store>/manual-signatures.xml, used by later resolves.
' A signature matches a file on FileName (any case), and on FileSize and FileMagic when it gives them.
Public Module Resolver

    Private ReadOnly ManualLock As New Object

    Public Function Upload(ByVal data As Byte()) As String
        If data.Length = 0 Then Throw New ArgumentException("Empty upload")
        Dim ref = NewRef()
        File.WriteAllBytes(RefFile("uploads", ref), data)
        Console.WriteLine("  upload of " & data.Length & " bytes stored as " & ref)
        Return ref
    End Function

    Public Function Resolve(ByVal unresolvedRef As String, ByVal inventoryRef As String) As String
        Dim unresolved = Expand(unresolvedRef)
        Dim inventory = Expand(inventoryRef)
        If unresolved.Root.Name <> "Unresolved" Then Throw New ArgumentException(unresolvedRef & " is no Unresolved list")

        Dim known = Signatures()
        Dim matched As New XElement("MatchedSoftware")
        Dim asked As Integer = 0
        For Each sw In unresolved.Root.Elements("UnmatchedSoftware").Elements("Software")
            asked += 1
            Dim name = CStr(sw.Element("FileName"))
            Dim size = CStr(sw.Element("FileSize"))
            Dim magic = CStr(sw.Element("FileMagic"))
            Dim sig = known.FirstOrDefault(Function(s) String.Equals(CStr(s.Attribute("FileName")), name, StringComparison.OrdinalIgnoreCase) AndAlso
                                                            Fits(s, "FileSize", size) AndAlso Fits(s, "FileMagic", magic))
            If sig IsNot Nothing Then
                matched.Add(New XElement("Software",
                    New XElement("Manufacturer", CStr(sig.Attribute("Manufacturer"))),
                    New XElement("Package", CStr(sig.Attribute("Package"))),
                    New XElement("MajorVersion", CStr(sig.Attribute("MajorVersion"))),
                    New XElement("MinorVersion", CStr(sig.Attribute("MinorVersion"))),
                    New XElement("Identifying", If(IsTrue(CStr(sig.Attribute("Identifying"))), "true", "false")),
                    New XElement("FileName", name),
                    New XElement("FileSize", size),
                    New XElement("FileMagic", magic)))
            End If
        Next

        Dim ref = NewRef()
        matched.Save(RefFile("results", ref))
        Console.WriteLine("  resolve for console " & CStr(unresolved.Root.Element("ConsoleVersion")) & " (inventory <" & inventory.Root.Name.LocalName & ">): " &
                          matched.Elements().Count() & " of " & asked & " matched, result " & ref)
        Return ref
    End Function

    Public Function Result(ByVal ref As String) As Byte()
        Return File.ReadAllBytes(RefFile("results", ref))
    End Function

    Public Function ManualResolve(ByVal ref As String) As String
        Dim manual = Expand(ref)
        If manual.Root.Name <> "ManuallyResolved" Then Throw New ArgumentException(ref & " is no ManuallyResolved list")
        Dim store = Path.Combine(Server.Store, "manual-signatures.xml")
        Dim added As Integer = 0
        SyncLock ManualLock
            Dim doc = If(File.Exists(store), XDocument.Load(store), New XDocument(New XElement("Signatures")))
            For Each sw In manual.Root.Elements("ManuallyResolvedSoftware").Elements("Software")
                Dim sig As New XElement("Software")
                For Each f In {"Manufacturer", "Package", "MajorVersion", "MinorVersion", "Identifying", "FileName", "FileSize", "FileMagic"}
                    sig.SetAttributeValue(f, CStr(sw.Element(f)))
                Next
                sig.SetAttributeValue("Identifying", If(IsTrue(CStr(sw.Element("Identifying"))), "true", "false"))
                If Not doc.Root.Elements().Any(Function(s) XNode.DeepEquals(s, sig)) Then
                    doc.Root.Add(sig)
                    added += 1
                End If
            Next
            doc.Save(store)
        End SyncLock
        Console.WriteLine("  manual resolutions: " & added & " added to " & store)
        Return "OK"
    End Function

    ''' <summary>The shipped signatures followed by the manual resolutions received so far.</summary>
    Private Function Signatures() As List(Of XElement)
        Dim list = XDocument.Load(Server.DataFile("signatures.xml")).Root.Elements("Software").ToList()
        SyncLock ManualLock
            Dim manual = Path.Combine(Server.Store, "manual-signatures.xml")
            If File.Exists(manual) Then list.AddRange(XDocument.Load(manual).Root.Elements("Software"))
        End SyncLock
        Return list
    End Function

    ''' <summary>True when the signature leaves the field out or gives the same number.</summary>
    Private Function Fits(ByVal sig As XElement, ByVal field As String, ByVal value As String) As Boolean
        Dim want = CStr(sig.Attribute(field))
        Return String.IsNullOrEmpty(want) OrElse want.Trim() = If(value, "").Trim()
    End Function

    Private Function IsTrue(ByVal s As String) As Boolean
        Return s IsNot Nothing AndAlso (s.Trim() = "1" OrElse s.Trim().Equals("true", StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>An uploaded file expanded with the console's own LZW codec and read as XML.</summary>
    Private Function Expand(ByVal ref As String) As XDocument
        Using packed As New MemoryStream(File.ReadAllBytes(RefFile("uploads", ref)))
            Dim plain As MemoryStream = New LZW.Codec().ExpandMemoryStream(packed)
            plain.Seek(0, SeekOrigin.Begin)
            Return XDocument.Load(plain)
        End Using
    End Function

    ''' <summary>Refs are 12 hex digits, well inside the 20 characters the console accepts.</summary>
    Private Function NewRef() As String
        Return Guid.NewGuid().ToString("N").Substring(0, 12)
    End Function

    Private Function RefFile(ByVal folder As String, ByVal ref As String) As String
        If ref.Length = 0 OrElse Not ref.All(Function(c) Uri.IsHexDigit(c)) Then Throw New FileNotFoundException("Bad ref " & ref)
        Dim dir = Path.Combine(Server.Store, folder)
        Directory.CreateDirectory(dir)
        Return Path.Combine(dir, ref.ToLowerInvariant())
    End Function

End Module
