Option Strict On
Imports System.Xml.Xsl
Imports System.Reflection
Imports System.IO
Imports System.Xml

Public Class TransformXML
    Const cMyClass As String = "TransformXML."

    Private m_appLocation As String
    ''' <summary>
    ''' Source audit XML; it is rewound before every transform because each reader leaves it at its
    ''' end.
    ''' </summary>
    Private m_XMLStream As MemoryStream
    ''' <summary>
    ''' Optional single style sheet; when it is Nothing the four built-in style sheets are applied
    ''' in turn instead.
    ''' </summary>
    Private m_XSLStream As MemoryStream
    Private m_OutputFile As String
    Private m_HeaderFile As String
    Private m_FooterFile As String

    Public Sub New(ByVal AppLocation As String, ByRef XMLStream As MemoryStream, ByRef XSLStream As MemoryStream, ByVal OutputFile As String)
        MyBase.New()
        m_appLocation = AppLocation
        m_XMLStream = XMLStream
        m_XSLStream = XSLStream
        m_OutputFile = OutputFile
    End Sub

    Property HeaderFile() As String
        Get
            Return m_HeaderFile
        End Get
        Set(ByVal Value As String)
            m_HeaderFile = Value
        End Set
    End Property

    Property FooterFile() As String
        Get
            Return m_FooterFile
        End Get
        Set(ByVal Value As String)
            m_FooterFile = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds one HTML file at m_OutputFile from header text, the output of one or more XSL
    ''' transforms of the audit XML, and footer text, all written through one StreamWriter. The
    ''' finished file is then rewritten with certain characters replaced by numeric character
    ''' references. Any exception is logged rather than thrown.
    ''' </summary>
    Sub Transform()
        Dim s As String
        Dim sr As StreamReader = Nothing
        Dim sw As StreamWriter = Nothing

        Trace.WriteLine(cMyClass + "Transform")
        Try

            If m_XMLStream Is Nothing = False Then Trace.WriteLine(cMyClass + "Transform XMLStream length " & m_XMLStream.Length)
            If m_XSLStream Is Nothing = False Then Trace.WriteLine(cMyClass + "Transform XSLStream length " & m_XSLStream.Length)

            ' To get the assembly 
            Dim executingAssembly As [Assembly] = Me.[GetType]().Module.Assembly
            ' Append is False, so an existing report is overwritten, using the writer's default
            ' UTF-8 encoding.
            sw = New StreamWriter(m_OutputFile, False)

            If m_HeaderFile Is Nothing OrElse m_HeaderFile.Length = 0 Then
                'General Reports Heading
                sr = New StreamReader(executingAssembly.GetManifestResourceStream("AuditConsole.Base Page Top.txt"))
                ' With the built-in header these three lines are written first and the resource
                ' text follows them; a custom header file from the Reports folder under
                ' m_appLocation is copied on its own with nothing added.
                sw.WriteLine("<HTML>")
                sw.WriteLine("<HEAD>")
                sw.WriteLine("<TITLE>" + Utils.DefaultReportHeader + "</TITLE>")
            Else
                sr = New StreamReader(m_appLocation + "\Reports\" + m_HeaderFile)
            End If
            s = sr.ReadToEnd
            sr.Close()
            sw.Write(s)

            If m_XSLStream Is Nothing Then
                ' Do it as before, The original mechansim, uses several XSL transform files
                ' Reset to start
                m_XMLStream.Seek(0, SeekOrigin.Begin)
                ' Each pass writes its transform output straight after the previous one in the
                ' same writer, so the sections appear in the order general, network,
                ' registeredsoftware, printermodem.
                Process(New XmlTextReader(executingAssembly.GetManifestResourceStream("AuditConsole.general.xsl")), New XmlTextReader(m_XMLStream), sw)

                ' Reset to start
                m_XMLStream.Seek(0, SeekOrigin.Begin)
                Process(New XmlTextReader(executingAssembly.GetManifestResourceStream("AuditConsole.network.xsl")), New XmlTextReader(m_XMLStream), sw)

                ' Reset to start
                m_XMLStream.Seek(0, SeekOrigin.Begin)
                Process(New XmlTextReader(executingAssembly.GetManifestResourceStream("AuditConsole.registeredsoftware.xsl")), New XmlTextReader(m_XMLStream), sw)

                ' Reset to start
                m_XMLStream.Seek(0, SeekOrigin.Begin)
                Process(New XmlTextReader(executingAssembly.GetManifestResourceStream("AuditConsole.printermodem.xsl")), New XmlTextReader(m_XMLStream), sw)
            Else
                ' We only have one XSL file which must process the summary and/or detailed XML
                ' Reset to start
                m_XMLStream.Seek(0, SeekOrigin.Begin)
                m_XSLStream.Seek(0, SeekOrigin.Begin)
                ' Both streams are rewound, so the transform reads each from its start whatever
                ' position it was left at.
                Process(New XmlTextReader(m_XSLStream), New XmlTextReader(m_XMLStream), sw)
            End If

            If m_FooterFile Is Nothing OrElse m_FooterFile.Length = 0 Then
                ' General Reports Footer
                sr = New StreamReader(executingAssembly.GetManifestResourceStream("AuditConsole.Base Page Bottom.txt"))
            Else
                sr = New StreamReader(m_appLocation + "\Reports\" + m_FooterFile)
            End If
            s = sr.ReadToEnd
            sr.Close()
            ' Reader and writer are set to Nothing after each explicit Close so the Finally block
            ' only closes those still open when an exception occurs.
            sr = Nothing
            sw.Write(s)
            sw.Close()
            sw = Nothing
            ' Remove any unacceptable characters and write a tmp file
            sr = New StreamReader(m_OutputFile)
            sw = New StreamWriter(m_OutputFile + ".tmp", False)
            ' The finished report is read line by line and written to a .tmp file; ReadLine drops
            ' the original line breaks and WriteLine adds the system newline after every line.
            Do While sr.EndOfStream = False
                s = sr.ReadLine
                ' Each listed character is replaced by a numeric character reference, so the page
                ' no longer relies on the file's byte encoding to show it.
                s = s.Replace("©", "&#169;")
                s = s.Replace("®", "&#174;")
                s = s.Replace("™", "&#153;")
                s = s.Replace("À", "&#192;")
                s = s.Replace("à", "&#224;")
                s = s.Replace("Â", "&#194;")
                s = s.Replace("â", "&#226;")
                s = s.Replace("Æ", "&#198;")
                s = s.Replace("æ", "&#230;")
                s = s.Replace("Ç", "&#199;")
                s = s.Replace("ç", "&#231;")
                s = s.Replace("È", "&#200;")
                s = s.Replace("è", "&#232;")
                s = s.Replace("É", "&#201;")
                s = s.Replace("é", "&#233;")
                s = s.Replace("Ê", "&#202;")
                s = s.Replace("ê", "&#234;")
                s = s.Replace("Ë", "&#203;")
                s = s.Replace("ë", "&#235;")
                s = s.Replace("Î", "&#206;")
                s = s.Replace("î", "&#238;")
                s = s.Replace("Ï", "&#207;")
                s = s.Replace("ï", "&#239;")
                s = s.Replace("Ô", "&#212;")
                s = s.Replace("ô", "&#244;")
                s = s.Replace(ChrW(&H152), "&#140;")
                s = s.Replace(ChrW(&H153), "&#156;")
                s = s.Replace("Ù", "&#217;")
                s = s.Replace("ù", "&#249;")
                s = s.Replace("Û", "&#219;")
                s = s.Replace("û", "&#251;")
                s = s.Replace("Ü", "&#220;")
                s = s.Replace("ü", "&#252;")
                s = s.Replace("«", "&#171;")
                s = s.Replace("»", "&#187;")
                s = s.Replace(ChrW(&H20AC), "&#128;")
                sw.WriteLine(s)
            Loop
            sr.Close()
            sr = Nothing
            sw.Close()
            sw = Nothing
            ' Overwrite existing ready file
            File.Copy(m_OutputFile + ".tmp", m_OutputFile, True)
            File.Delete(m_OutputFile + ".tmp")

            Trace.WriteLine(cMyClass + "Transform SUCCESS")
        Catch ex As Exception
            Utils.LogError(cMyClass + "Transform", ex, False)
        Finally
            If sr Is Nothing = False Then sr.Close()
            If sw Is Nothing = False Then
                sw.Flush()
                sw.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Loads the style sheet, transforms the XML reader into the shared writer and returns True, or
    ''' traces the error and returns False; Transform ignores the result, so a failing style sheet
    ''' only leaves its section out.
    ''' </summary>
    Private Function Process(ByRef XSLStream As XmlReader, ByRef XMLStream As XmlReader, ByRef sw As StreamWriter) As Boolean
        Dim res As Boolean = False
        Try
            Trace.WriteLine(cMyClass + "Process Transform ")
            Dim xForm As New System.Xml.Xsl.XslCompiledTransform()
            xForm.Load(XSLStream)

            Dim settings As XmlWriterSettings = New XmlWriterSettings
            settings.Indent = True
            settings.IndentChars = ControlChars.Tab
            ' Auto conformance lets the transform emit a fragment rather than a whole document,
            ' which several outputs sharing one page need; with CheckCharacters off, characters
            ' invalid in XML pass through instead of throwing.
            settings.ConformanceLevel = System.Xml.ConformanceLevel.Auto
            settings.CheckCharacters = False
            Dim xmlWriter As XmlWriter = XmlWriter.Create(sw, settings)
            xForm.Transform(XMLStream, xmlWriter)
            ' An XmlWriter created over a TextWriter does not close it by default, so sw stays
            ' open for the next pass and the footer.
            xmlWriter.Close()
            Trace.WriteLine(cMyClass + "Process Transform SUCCESS")
            res = True
        Catch ex As Exception
            Trace.WriteLine(cMyClass + "Process Error " + ex.Message)
            If ex.InnerException Is Nothing = False Then
                Trace.WriteLine(cMyClass + "Process InnerException " + ex.InnerException.Message)
            End If
            Trace.WriteLine(cMyClass + "Process Source " + ex.Source)
            Trace.WriteLine(cMyClass + "Process Stack " + ex.StackTrace)
        End Try
        Return res
    End Function
End Class
