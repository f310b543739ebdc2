' Stand-in for the company's CR library (not available here): finds the settings file and reads one
' key from it, in the format UserSettings.UpdateNode writes:
' <configuration><galnoFen><add key="..." value="..."/></galnoFen></configuration>
Imports System.IO
Imports System.Xml

Namespace CR
    Public Class CR
        ''' <summary>The settings file beside the running program, shared by the console and JetUtils; Nothing when it is absent.</summary>
        Public Shared Function GetConfigFile() As String
            Dim config As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AuditConsole.settings.xml")
            If File.Exists(config) Then Return config
            Return Nothing
        End Function

        ''' <summary>The value of the first add element under baseNodes whose key matches, else defaultValue.</summary>
        Public Shared Function GetConfigNode(ByVal xmlDoc As XmlDocument, ByVal baseNodes As XmlNode, ByVal key As String, Optional ByVal defaultValue As String = Nothing) As String
            For Each node As XmlNode In baseNodes.ChildNodes
                If node.Attributes IsNot Nothing AndAlso node.Attributes("key") IsNot Nothing AndAlso node.Attributes("key").Value = key Then
                    Return node.Attributes("value").Value
                End If
            Next
            Return defaultValue
        End Function
    End Class
End Namespace
