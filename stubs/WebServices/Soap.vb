' Stand-in for the vendor's two SOAP 1.1 services, which can't be reached from here, as the
' console's proxies call them (RegistrationWS and UpdateWS Reference.vb, namespace
' http://galnofen.com/, document/literal wrapped):
'   registration.asmx        CreateRegistrationRecord: the data comes in the RegistrationRecord
'                            SOAP header; each one is stored as a file in <store>/registrations/.
'   auditconsoleupdate.asmx  GetLatestVersion: answers the highest release in versions.xml as a
'                            VersionRecord (Version, ReleaseDate).
Public Module Soap

    Private ReadOnly Env As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    Private ReadOnly Ns As XNamespace = "http://galnofen.com/"
    Private ReadOnly RegLock As New Object
    Private RegCount As Integer

    ''' <summary>The response envelope for a request to service ("registration.asmx" or "auditconsoleupdate.asmx").</summary>
    Public Function Answer(ByVal service As String, ByVal request As String, ByRef status As Integer) As String
        Dim op As XName = Nothing
        Try
            Dim doc As XDocument = XDocument.Parse(request)
            op = doc.Root.Element(Env + "Body").Elements().First().Name
            If service = "registration.asmx" AndAlso op = Ns + "CreateRegistrationRecord" Then
                Dim header = doc.Root.Element(Env + "Header")
                Dim record = If(header Is Nothing, Nothing, header.Element(Ns + "RegistrationRecord"))
                If record Is Nothing Then Throw New ArgumentException("No RegistrationRecord header")
                StoreRegistration(record)
                Return Envelope(New XElement(Ns + "CreateRegistrationRecordResponse"))
            ElseIf service = "auditconsoleupdate.asmx" AndAlso op = Ns + "GetLatestVersion" Then
                Dim latest = LatestRelease()
                Return Envelope(New XElement(Ns + "GetLatestVersionResponse",
                                New XElement(Ns + "GetLatestVersionResult",
                                    New XElement(Ns + "Version", latest.Item1),
                                    New XElement(Ns + "ReleaseDate", latest.Item2))))
            End If
            status = 500
            Return Fault("soap:Client", "Server did not recognize the operation " & op.ToString() & " of " & service)
        Catch ex As Exception
            status = 500
            Return Fault("soap:Server", ex.Message)
        End Try
    End Function

    ''' <summary>Writes the header's fields, with when and where they came from, to a new file.</summary>
    Private Sub StoreRegistration(ByVal record As XElement)
        Dim stored As New XElement("Registration", New XAttribute("Received", Now.ToString("s")))
        For Each f In record.Elements()
            stored.Add(New XElement(f.Name.LocalName, f.Value))
        Next
        Dim folder = Path.Combine(Server.Store, "registrations")
        Directory.CreateDirectory(folder)
        SyncLock RegLock
            RegCount += 1
            Dim name = Path.Combine(folder, Now.ToString("yyyyMMdd-HHmmss-fff") & "-" & RegCount & ".xml")
            stored.Save(name)
            Console.WriteLine("  registration of '" & CStr(stored.Element("Registrant")) & "' stored in " & name)
        End SyncLock
    End Sub

    ''' <summary>Version and release date of the highest Release in versions.xml (empty when it names none).</summary>
    Private Function LatestRelease() As Tuple(Of String, String)
        Dim best As Version = Nothing
        Dim answer = Tuple.Create("", "")
        For Each r In XDocument.Load(Server.DataFile("versions.xml")).Root.Elements("Release")
            Dim v As Version = Nothing
            If Version.TryParse(CStr(r.Attribute("Version")), v) AndAlso (best Is Nothing OrElse v > best) Then
                best = v
                answer = Tuple.Create(CStr(r.Attribute("Version")), CStr(r.Attribute("ReleaseDate")))
            End If
        Next
        Return answer
    End Function

    Private Function Envelope(ByVal content As XElement) As String
        Dim doc As New XDocument(New XDeclaration("1.0", "utf-8", Nothing),
            New XElement(Env + "Envelope", New XAttribute(XNamespace.Xmlns + "soap", Env.NamespaceName),
                New XElement(Env + "Body", content)))
        Return doc.Declaration.ToString() & doc.ToString(SaveOptions.DisableFormatting)
    End Function

    Private Function Fault(ByVal code As String, ByVal message As String) As String
        Return Envelope(New XElement(Env + "Fault", New XElement("faultcode", code), New XElement("faultstring", message)))
    End Function

End Module
